/*
 * Drives warehouse transfer steps from a PDA. It asks for the next detail of a job, confirms a
 * scanned package at a location, validates a job against a scanned location, and looks up a
 * package by its barcode. Each method checks a required id, builds a parameter collection that
 * mixes arguments with the session's machine and warehouse, and calls a stored procedure through
 * DataManager. The outcome goes to the ProcessHelper passed by ref: Success and Data when it
 * works, Success false and LastException when it fails. The barcode lookup also reads a value back
 * from the collection after the call, so the collection carries results out of the procedure as
 * well as parameters in.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using OBRIVIA.Utilities.General;
using OBRIVIA.Objects;
using OBRIVIA.Data;
using static OBRIVIA.Processing.ProcessManager;

namespace ObriviaPDA_Processes
{
    public static class Traspaso
    {
        /// <summary>
        /// Asks pda_trabajo_proximodetalletraspaso for the next transfer detail of job
        /// IdTrabajoAlm, starting from IdDocDetalle.
        /// </summary>
        public static bool SGA_PDA_dll_Traspaso_Continuar(EntityObject Entity,int IdTrabajoAlm, int IdDocDetalle, ref ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();
                ArrayList DatabaseContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                // A job id of 0 is rejected before any database call, with the fixed message "No
                // existe el trabajo" and no procedure run.
                if (IdTrabajoAlm != 0)
                {
                    dicData.Add("IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"]);
                    dicData.Add("IdTrabajo", IdTrabajoAlm);
                    dicData.Add("IdDocDetalle", IdDocDetalle);
                    // IdEstado and EsBulto are always sent as 0 from this method.
                    dicData.Add("IdEstado", 0);

                    dicData.Add("EsBulto", 0);

                    // The argument IdTrabajoAlm is sent under the key IdTrabajo, and the machine
                    // comes from the session key "currentMaquina".
                    if (tmpManager.ExecuteStoredResult("pda_trabajo_proximodetalletraspaso", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = dicData;
                        return ret.Success;
                    }
                    throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
                }
                else
                    throw new InvalidOperationException(("No existe el trabajo"), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        }

        /// <summary>
        /// Confirms that package CodBultoLect was read at location CodUbicLect for detail
        /// IdDocDetalle, in the session's current warehouse.
        /// </summary>
        public static bool SGA_PDA_dll_Trabajo_Traspaso_ConfirmaLecturaBulto(EntityObject Entity,int IdDocDetalle,String CodUbicLect,String CodBultoLect, ref ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();
                ArrayList DatabaseContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                // An IdDocDetalle of 0 fails straight away with a fixed message, and no procedure
                // is called.
                if (IdDocDetalle != 0)
                {
                    dicData.Add("IdDocDetalle", IdDocDetalle);
                    dicData.Add("CodBulto", CodBultoLect);
                    dicData.Add("IdAlmacen", ret.ConfToken.UserSecurity["currentAlmacen"]);
                    dicData.Add("CodUbicacion", CodUbicLect);
                    if (tmpManager.ExecuteStoredResult("PDA_Trabajo_Traspaso_ConfirmaLecturaBulto", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = dicData;
                        return ret.Success;
                    }
                    throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
                }
                else
                    throw new InvalidOperationException(("No existen datos para confirmar"), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        }

        /// <summary>
        /// Validates job idTrabajo against the scanned location. It sends the session machine and
        /// warehouse along with the job and location.
        /// </summary>
        public static bool SGA_PDA_dll_Trabajo_Traspaso_Validar(EntityObject Entity,int idTrabajo,String CodUbicLect, ref ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet retDataSet = new DataSet();
                ArrayList DatabaseContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                // A job id of 0 fails with the same fixed message as the confirm method.
                if (idTrabajo != 0)
                {
                    dicData.Add("IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"]);
                    dicData.Add("IdAlmacen", ret.ConfToken.UserSecurity["currentAlmacen"]);
                    dicData.Add("CodUbicacion", CodUbicLect);
                    dicData.Add("IdTrabajo", idTrabajo);
                    if (tmpManager.ExecuteStoredResult("PDA_Trabajo_Traspaso_Validar", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = dicData;
                        return ret.Success;
                    }
                    throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
                }
                else
                    throw new InvalidOperationException(("No existen datos para confirmar"), tmpManager.LastException);
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
            }
            return ret.Success;
        }

        /// <summary>
        /// Looks up a package by barcode in the current warehouse. It only reports success when the
        /// procedure leaves a non-zero IdBulto in dicData.
        /// </summary>
        public static bool SGA_PDA_dll_Bulto_BuscarPorCodigoBarras(EntityObject Entity,String CodBulto, ref ProcessHelper ret)
        {
            BaseCollection dicData = new BaseCollection();
            DataSet retDataSet = new DataSet();
            try
            {
                DataManager tmpManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                dicData.Add("CodBulto", CodBulto);
                // The warehouse is converted to int here, unlike the other methods, which pass the
                // session value as it is. A value that cannot be converted throws and is caught
                // below.
                dicData.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                // IdBulto is seeded with 0 so the procedure has a slot to fill. It is read back
                // from dicData after the call.
                dicData.Add("IdBulto", 0);
                if (tmpManager.ExecuteStoredResult("pSGA_PDA_Bulto_BuscarPorCodigoBarras", dicData, ref retDataSet, "SQLInstruction,ErrorMsg"))
                {
                    // After a successful call, IdBulto can still mean "not found". A DBNull value
                    // or a value of 0 both raise "Bulto no encontrado". Any other value, such as
                    // 42, sets Success and returns dicData in ret.Data.
                    if (!(dicData["IdBulto"] is DBNull))
                    {
                        if (Convert.ToInt32(dicData["IdBulto"]) == 0)
                        {
                            throw new InvalidOperationException(("Bulto no encontrado"), tmpManager.LastException);
                        }
                        ret.Success = true;
                        ret.Data = dicData;
                        return ret.Success;
                    }
                    throw new InvalidOperationException(("Bulto no encontrado"), tmpManager.LastException);
                }
                // Reached only when the procedure call itself returned false. The message is
                // ErrorMessage, or the inner exception message of LastException when ErrorMessage
                // is empty.
                throw new InvalidOperationException((!string.IsNullOrEmpty(tmpManager.ErrorMessage) ? tmpManager.ErrorMessage : tmpManager.LastException.InnerException.Message), tmpManager.LastException);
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
