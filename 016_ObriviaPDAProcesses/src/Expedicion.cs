/*
 * Serves the shipping flow with two steps: fetching the next detail of a shipping order for the
 * current machine, and finalizing a job. ProximoDetalle is a single stored-procedure call whose
 * collection is returned in ret.Data. Finalizar first validates the job against a destination
 * location and, only when that succeeds, queries the packages still pending for the given
 * shipment, recipient and machine, adding that figure to the returned collection. Both report only
 * through the ref ProcessHelper and turn any exception into Success false with LastException set.
 */
using OBRIVIA.Data;
using OBRIVIA.Objects;
using OBRIVIA.Processing;
using OBRIVIA.Utilities.General;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;

namespace ObriviaPDA_Processes
{
    public static class Expedicion
    {
        /// <summary>
        /// Asks for the next detail of a shipping order, sending order, job and detail ids plus the
        /// current machine from the session.
        /// </summary>
        public static bool ProximoDetalle(EntityObject Entity, int IdOrden, int IdTrabajo, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet ds = new DataSet();
                ArrayList al = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                terminalCollection.Add("IdOrden", IdOrden);
                // The machine id is taken from the session as stored, so the same order can yield
                // different next details per device only if the procedure uses it.
                terminalCollection.Add("IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"]);
                terminalCollection.Add("IdTrabajo", IdTrabajo);
                terminalCollection.Add("IdDocDetalle", IdDocDetalle);

                if (dataManager.ExecuteStoredResult("pSGA_PDA_Trabajo_ProximoDetalleOrdenExpedicion", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = terminalCollection;
                    return true;
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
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
        /// Validates a job against a destination location and then reports how many packages remain
        /// for the shipment and recipient on this machine.
        /// </summary>
        public static bool Finalizar(EntityObject Entity, int IdTrabajo, string CodUbicDestino, int IdExpedicion, int IdDestinatario, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet ds = new DataSet();
                ArrayList al = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                terminalCollection.Add("IdTrabajo", IdTrabajo);
                terminalCollection.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                terminalCollection.Add("CodUbicDestino", CodUbicDestino);

                // The pending-package query runs only when validation succeeds; a failed
                // validation skips it and throws into the catch.
                if (dataManager.ExecuteStoredResult("PDA_Trabajo_Validar", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                    object idMaquina = ret.ConfToken.UserSecurity["currentMaquina"];
                    // The query uses named parameters instead of concatenated values, and the
                    // machine id is converted to string to match the @IdMaquina parameter.
                    List<DbParameter> parameters = new List<DbParameter>
                    {
                        dataManager.Parameter("@IdExpedicion", IdExpedicion),
                        dataManager.Parameter("@IdDestinatario", IdDestinatario),
                        dataManager.Parameter("@IdMaquina", Convert.ToString(idMaquina) ?? string.Empty)
                    };
                    // MAX keeps a single figure even when several rows match the shipment,
                    // recipient and machine.
                    DataTable dt = dataManager.DataTable("SELECT MAX(BultosPendientes) FROM VPDA_Ordenes_Carga_Expediciones_Destinatarios WHERE IdExpedicion = @IdExpedicion AND IdDestinatario = @IdDestinatario AND IdMaquina = @IdMaquina", parameters);

                    // An empty table gives 0; otherwise the first cell is stored as returned by
                    // the query, under a key the procedure did not set.
                    terminalCollection["BultosPendientes"] = dt.Rows.Count == 0 ? 0 : dt.Rows[0][0];

                    ret.Success = true;
                    ret.Data = terminalCollection;
                    return true;
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }


    }
}
