/*
 * Wraps a set of database operations for a PDA reception workflow. Each method takes its arguments
 * and values from the user's session, sends them to a stored procedure through
 * DataManager.ExecuteStoredResult or runs a direct SQL statement, and reports the outcome on the
 * shared ProcessHelper. On success, ret.Success is set and, for the stored-procedure calls,
 * ret.Data is the parameter collection. On failure, ret.Success is false and ret.LastException
 * holds the cause. No exception leaves these methods. Apart from the header call, each method is
 * keyed by IdAsistente, and the class holds no state of its own.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using OBRIVIA.Utilities.General;
using OBRIVIA.Objects;
using OBRIVIA.Data;
using static OBRIVIA.Processing.ProcessManager;

namespace ObriviaPDA_Processes
{
    public static class Recepciones
    {
        /// <summary>
        /// Builds the header parameters: the supplier, the document number and date, the reception
        /// location, the two flags and an optional order id. It adds the warehouse from the session
        /// and calls PDA_Asistente_Recepcion_Cabecera_Crear. It returns the same value it leaves in
        /// ret.Success.
        /// </summary>
        public static bool AsistenteCabeceraCrear(EntityObject Entity,String IdProveedor,String NumAlbProv,DateTime FechaAlb,String IdUbicacionRecepcion,Boolean GenerarOrdenRecep,Boolean Actualizar_Albaranes,Nullable<int> IdOrdenRecepcion, ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                // A new DataManager is built for each call from the session's
                // "DataConnectionString" SQLContext. No connection or manager is shared between
                // methods.
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();
                ArrayList DatabaseContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                dicData.Add("IdProveedor", IdProveedor);
                dicData.Add("NumAlbProv", NumAlbProv);
                dicData.Add("FechaAlb", FechaAlb);
                dicData.Add("IdUbicacionRecepcion", IdUbicacionRecepcion);
                dicData.Add("GenerarOrdenRecep", GenerarOrdenRecep);
                dicData.Add("Actualizar_Albaranes", Actualizar_Albaranes);
                // Both 0 and null are sent as null, so a caller can pass 0 for "no order". For
                // example, 0 becomes null and 57 stays 57.
                dicData.Add("IdOrdenRecepcion", IdOrdenRecepcion == 0 || IdOrdenRecepcion == null ? null : IdOrdenRecepcion);
                // The warehouse does not come from the arguments. It is read from the session key
                // "currentAlmacen", so the header belongs to the user's current warehouse.
                dicData.Add("IdAlmacen", ret.ConfToken.UserSecurity["currentAlmacen"]);
                // A true result means the procedure reported success. dicData is then handed back
                // as ret.Data, so the caller sees the exact values that were sent.
                if (tmpManager.ExecuteStoredResult("PDA_Asistente_Recepcion_Cabecera_Crear", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = dicData;
                    return ret.Success;
                }
                // This throw is caught by the method's own catch block, which gives one failure
                // path. The message is DataManager.ErrorMessage when that is non-empty. Otherwise
                // it is the inner exception message of LastException.
                throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                // Every failure ends here, including ones raised by the DataManager constructor or
                // the session lookups. Callers must check the return value or ret.LastException,
                // because nothing is rethrown.
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        } 
        public static bool SeleccionPedido(EntityObject Entity, int IdDocObjeto, bool Seleccionado, int IdAsistente, string Objeto, ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataTable dtDatos;
                // Only Objeto goes through a DbParameter, and a null Objeto is sent as an empty
                // string.
                List<DbParameter> parametros = new List<DbParameter> { tmpManager.Parameter("@Objeto", Objeto ?? "") };
                // Seleccionado becomes 1 or 0, and the two ints are written into the statement
                // text. For example, (true, 12, 3, "X") updates the rows with IdDocObjeto 12,
                // IdAsistente 3 and Objeto 'X' to Seleccionado = 1.
                dtDatos = tmpManager.DataTable("UPDATE TempAsis_Pda_Recepcion_DocsRecep SET Seleccionado = " + (Seleccionado == true ? 1 : 0) + " WHERE IdDocObjeto = " + IdDocObjeto + " AND IdAsistente = " + IdAsistente + " AND Objeto = @Objeto", parametros);
                // Success only means the statement ran without throwing. A WHERE that matches no
                // row still returns true.
                ret.Success = true;
                return ret.Success;
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        } 
        /// <summary>
        /// Adds one read line to the session identified by IdAsistente through
        /// PDA_Asistente_Recepcion_Lineas_Agregar.
        /// </summary>
        public static bool AsistenteLineaAgregar(EntityObject Entity,int IdAsistente,String IdArticulo,int Cantidad,Object NumLoteProv,Object P1,Object P2, ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();
                ArrayList DatabaseContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                dicData.Add("IdAsistente", IdAsistente);
                dicData.Add("IdArticulo", IdArticulo);
                dicData.Add("Cantidad", Cantidad);
                // Cajas is always sent as 1, whatever the quantity.
                dicData.Add("Cajas", 1);

                // The three optional values go through ToString, and an empty result is sent as
                // null. For example, "" becomes null and "L12" stays "L12". A null argument throws
                // on ToString and lands in the catch, so Success is false.
                dicData.Add("NumLoteProv", (NumLoteProv.ToString()) == ""?null: NumLoteProv.ToString());
                dicData.Add("P1", (P1.ToString())==""?null: P1.ToString());
                dicData.Add("P2", (P2.ToString()) == "" ? null : P2.ToString());
                if (tmpManager.ExecuteStoredResult("PDA_Asistente_Recepcion_Lineas_Agregar", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = dicData;
                    return ret.Success;
                }
                throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        } 
        /// <summary>
        /// Removes reads through PDA_Asistente_Recepcion_Lineas_Borrar. IdLinea and IdDetalle can
        /// each be left out by passing 0 or null.
        /// </summary>
        public static bool EliminarLecturas(EntityObject Entity,Nullable<int> IdLinea,Nullable<int> IdDetalle,int IdAsistente, ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();

                dicData.Add("IdAsistente", IdAsistente);
                // Here 0 is mapped to null and null stays null, because null == 0 is false. For
                // example, IdLinea 0 gives null and IdLinea 8 gives 8.
                dicData.Add("IdLinea", IdLinea == 0 ? null : IdLinea);
                dicData.Add("IdDetalle", IdDetalle == 0 ? null : IdDetalle);
                
                if (tmpManager.ExecuteStoredResult("PDA_Asistente_Recepcion_Lineas_Borrar", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = dicData;
                    return ret.Success;
                }
                throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        }
        public static bool GenerarAlbaran(EntityObject Entity,int IdAsistente, ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();
                dicData.Add("IdAsistente", IdAsistente);

                // PDA_Asistente_Recepcion gets IdAsistente as its only parameter.
                if (tmpManager.ExecuteStoredResult("PDA_Asistente_Recepcion", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = dicData;
                    return ret.Success;
                }
                throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        }
        public static bool EliminarAsistente(EntityObject Entity,int IdAsistente, ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataTable dtDatos;
                // Deletes the TempAsis_PDA_Recepcion_Cabecera row for this IdAsistente by direct
                // SQL. The id is written into the statement text, and success only means the
                // statement did not throw.
                dtDatos = tmpManager.DataTable("DELETE TempAsis_PDA_Recepcion_Cabecera WHERE IdAsistente = "+IdAsistente, null);
                ret.Success = true;
                return ret.Success;
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        } 
    }
}
