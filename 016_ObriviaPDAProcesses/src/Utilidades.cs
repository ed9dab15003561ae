/*
 * Static helpers run counts, updates and stored procedures against the database named by the
 * "DataConnectionString" entry of the caller's user security. Each method builds its own
 * DataManager from ret.ConfToken and uses the ref ProcessHelper as its only channel back to the
 * caller. The bool return always matches ret.Success. On failure, ret.LastException holds the
 * exception. Stored procedure wrappers turn a false result from ExecuteStoredResult into an
 * InvalidOperationException, which their own catch then records, so no failure from the shown
 * steps reaches the caller as a thrown exception.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlClient;
#region UsingDirectives
using OBRIVIA.Security;
using OBRIVIA.Data;
using OBRIVIA.Processing;
using OBRIVIA.Utilities;
using OBRIVIA.Utilities.General;
using OBRIVIA.Objects;
using static OBRIVIA.Processing.ProcessManager;

#endregion

namespace ObriviaPDA_Processes
{          
	#region CustomProcesses

    
    /// <summary>
    /// Holds no state between calls; every method opens a fresh DataManager, so calls are
    /// independent and may run in any order.
    /// </summary>
    public static class Utilidades
	{		
        /// <summary>
        /// Recibe un campo y una tabla y WHERE campoWhere = Valor y devuelve el número de registros en ret.Data["count"]
        /// </summary>
        public static bool CuentaRegistrosConsulta(EntityObject Entity, string Campo, string Tabla, string CampoWhere, string Valor, ref ProcessManager.ProcessHelper ret)
        {
            DataManager dm;
            System.Data.DataTable dt;

            try
            {
                // The connection context comes from ret.ConfToken, so ret must already carry a
                // token whose ConnectionStrings contain "DataConnectionString"; if it does not,
                // the lookup fails inside the try and is reported as a failure.
                dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                // Only Valor is sent as a bound parameter, and a null Valor is sent as an empty
                // string, so a null never reaches the comparison as a database NULL.
                List<DbParameter> parametros = new List<DbParameter> { dm.Parameter("@Valor", Valor ?? string.Empty) };
                // Campo, Tabla and CampoWhere are pasted into the SQL text as given. For example,
                // Campo "IdAviso", Tabla "Avisos", CampoWhere "Leido" and Valor "0" give "SELECT
                // COUNT(IdAviso) FROM Avisos WHERE Leido = @Valor" with @Valor = "0".
                dt = dm.DataTable("SELECT COUNT(" + Campo + ") FROM " + Tabla + " WHERE " + CampoWhere + " = @Valor", parametros);
            }
            catch (Exception ex)
            {
                // On any failure, ret.Data is left untouched, so a "count" from an earlier call
                // may still be there; callers should check the return value first.
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }

            ret.Success = true;
            // COUNT without GROUP BY yields one row and one column, so the count is the first cell
            // of the first row. It is stored as whatever object the provider returned, not
            // converted to int.
            ret.Data["count"] = dt.Rows[0][0];
            return true;
        }

        /// <summary>
        /// Runs a complete query supplied by the caller and publishes the first cell of its first
        /// row as ret.Data["count"], whatever that column holds. The query text is sent as is, with
        /// no parameters.
        /// </summary>
        public static bool CuentaRegistrosConsultaCompleta(EntityObject Entity, string Query, ref ProcessManager.ProcessHelper ret)
        {
            DataManager dm;
            System.Data.DataTable dt;

            try
            {
                dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                dt = dm.DataTable(Query);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }

            ret.Success = true;
            // Reading Rows[0] happens after the try block, so the query must return at least one
            // row for this line to work.
            ret.Data["count"] = dt.Rows[0][0];
            return true;
        }

        /// <summary>
        /// Llama al stored pSGA_PDA_Asocia_Terminal_Empleado
        /// </summary>
        public static bool AsociarTerminalEmpleado(EntityObject Entity, int IdEmpleado, int IdTerminal, ref ProcessManager.ProcessHelper ret)
        {
            // Stored procedure wrapper pattern, shared by the methods below: fill a BaseCollection
            // with named arguments, call ExecuteStoredResult with "SQLInstruction,ErrorMsg", and
            // treat a false return as an error.
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // Argument names in Campos are passed by name to
                // pSGA_PDA_Asocia_Terminal_Empleado, so they must match the procedure's parameter
                // names.
                Campos.Add("IdEmpleado", IdEmpleado);
                Campos.Add("IdTerminal", IdTerminal);
                // The exception message prefers dm.ErrorMessage. Only when that is empty does it
                // fall back to the inner exception of dm.LastException, which is also attached as
                // the inner exception.
                if (!dm.ExecuteStoredResult("pSGA_PDA_Asocia_Terminal_Empleado", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                // The result set filled into dsResultado is not copied into ret, so success is
                // reported only through ret.Success and the return value.
                ret.Success = true;
                return true;
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Asocia un empleado a un almacen
        /// </summary>
        public static bool AsociarEmpleadoAlmacen(EntityObject Entity, int IdEmpleado, int IdAlmacen, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // Same call as the terminal association, but with IdAlmacen and
                // pSGA_PDA_Asocia_Almacen_Empleado.
                Campos.Add("IdEmpleado", IdEmpleado);
                Campos.Add("IdAlmacen", IdAlmacen);
                if (!dm.ExecuteStoredResult("pSGA_PDA_Asocia_Almacen_Empleado", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                ret.Success = true;
                return true;
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Busca el articulo mediante el campo de búsqueda
        /// </summary>
        public static bool BuscaArticulo(EntityObject Entity, string CampoBusqueda, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // The search text is sent under the name CodBusqueda, not under the method's
                // parameter name CampoBusqueda.
                Campos.Add("CodBusqueda", CampoBusqueda);
                if (dm.ExecuteStoredResult("pSGA_PDA_Articulo_Buscar", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    // ret.Data is replaced by the same Campos collection that was passed to the
                    // procedure; dsResultado is not placed in ret. Any earlier entries in
                    // ret.Data, such as "count", are no longer reachable through ret.
                    ret.Data = Campos;
                    return true;
                }
                else
                {
                    // Reached only when ExecuteStoredResult returns false; the catch below turns
                    // this exception into ret.LastException and a false return.
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Busca artículos mediante el código de barras
        /// </summary>
        public static bool BuscaArticuloPorCodigos(EntityObject Entity, string CampoBusqueda, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // The barcode search sends CampoBusqueda under the name CodBarras to
                // PDA_Articulo_BuscarPorCodigoBarrasPropiedades. As in BuscaArticulo, ret.Data
                // then becomes Campos.
                Campos.Add("CodBarras", CampoBusqueda);
                if (dm.ExecuteStoredResult("PDA_Articulo_BuscarPorCodigoBarrasPropiedades", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = Campos;
                    return true;
                }
                else
                {
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Rellena la tabla temporal de propiedades para un artículo
        /// </summary>
        public static bool RellenaTablaTemporalPropiedades(EntityObject Entity, string IdArticulo, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // IdArticulo is a string here, while the related fill methods take int
                // identifiers, so the value is passed to the procedure exactly as the caller gives
                // it.
                Campos.Add("IdArticulo", IdArticulo);
                // Only success or failure of the fill is reported; ret.Data is not changed on
                // either path.
                if (dm.ExecuteStoredResult("PDA_RellenaTablaTemporalPropiedades", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    return true;
                }
                else
                {
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Rellena la tabla temporal de propiedades para una ubicación de un almacén
        /// </summary>
        public static bool RellenaTablaTemporalPropiedadesUbicacion(EntityObject Entity, int IdAlmacen, string IdUbicacion, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // Both IdAlmacen and IdUbicacion are sent, so the procedure receives the location
                // together with its warehouse.
                Campos.Add("IdAlmacen", IdAlmacen);                
                Campos.Add("IdUbicacion", IdUbicacion);
                if (dm.ExecuteStoredResult("pSGA_PDA_Ubicacion_RellenaTablaTempProp", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    return true;
                }
                else
                {
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Rellena la tabla temporal de propiedades para un trabajo
        /// </summary>
        public static bool RellenaTablaTemporalPropiedadesTrabajo(EntityObject Entity, int IdTrabajo, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // Fills the temporary property table for one job through
                // pSGA_PDA_Trabajo_RellenaTablaTempProp; the result set is discarded, as in the
                // other fill methods.
                Campos.Add("IdTrabajo", IdTrabajo);
                if (dm.ExecuteStoredResult("pSGA_PDA_Trabajo_RellenaTablaTempProp", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    return true;
                }
                else
                {
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }    

        /// <summary>
        /// Rellena la tabla temporal de propiedades para el asistente de recepción
        /// </summary>
        public static bool RellenaTablaTemporalPropiedadesAsistenteRecepcion(EntityObject Entity, int IdAsistente, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection Campos = new BaseCollection();
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                System.Data.DataSet dsResultado = new System.Data.DataSet();

                // The reception assistant id goes to pSGA_PDA_Recepcion_RellenaTablaTempProp under
                // the name IdAsistente.
                Campos.Add("IdAsistente", IdAsistente);
                if (dm.ExecuteStoredResult("pSGA_PDA_Recepcion_RellenaTablaTempProp", Campos, ref dsResultado, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    return true;
                }
                else
                {
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        /// <summary>
        /// Marca un aviso como leido
        /// </summary>
        public static bool MarcarAvisoLeido(EntityObject Entity, int IdAviso, ref ProcessManager.ProcessHelper ret)
        {
            DataManager dm;
            System.Data.DataTable dt;
            try
            {
                dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                // The UPDATE runs through DataTable, and the returned table is not used. Because
                // IdAviso is an int, the formatted text holds only its digits; for example, 42
                // gives "UPDATE Avisos set Leido = 1 WHERE IdAviso = 42".
                dt = dm.DataTable(string.Format("UPDATE Avisos set Leido = 1 WHERE IdAviso = {0}", IdAviso));
                // Success is reported whenever the statement runs without an exception, even when
                // no row has that IdAviso, because the number of affected rows is not checked.
                ret.Success = true;
                return true;
            }
            catch (Exception ex)
            {
                // As in every method here, a failure is reported through ret and the return value
                // rather than by rethrowing.
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }
    }
	#endregion
}
