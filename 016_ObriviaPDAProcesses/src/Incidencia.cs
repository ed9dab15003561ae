/*
 * Records warehouse incidents from a handheld session by passing named parameters to stored
 * procedures. Both methods follow one pattern: fill a BaseCollection, run a procedure through a
 * DataManager bound to the session's DataConnectionString, and on success hand that same
 * collection back in ret.Data with ret.Success set. Any failure is caught locally, including the
 * exception each method raises when the procedure reports an error. It is reported only through
 * ret.Success, ret.LastException and the false return, so callers must check those instead of
 * catching exceptions.
 */
using System;
using System.Collections;
using System.Data;

using OBRIVIA.Configuration;
using OBRIVIA.Data;
using OBRIVIA.Objects;
using static OBRIVIA.Processing.ProcessManager;
using OBRIVIA.Security;
using OBRIVIA.Utilities.General;

namespace ObriviaPDA_Processes
{
    public static class Incidencia
    {
        public static bool Rellenar(EntityObject Entity, object IdBulto, object IdTrabajo, object IdDocDetalle, object IdOrdenCarga, ref ProcessHelper ret)
        {
            BaseCollection bc = new BaseCollection();

            try
            {
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet dsResult = new DataSet();
                ArrayList lstValidConnection = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                bc.Add("IdBulto", IdBulto);
                bc.Add("IdTrabajo", IdTrabajo);
                bc.Add("IdDocDetalle", IdDocDetalle);
                bc.Add("IdOrdenCarga", IdOrdenCarga);
                // Both codes go in as empty strings, so the collection handed back carries these
                // keys alongside the four identifiers.
                bc.Add("CodigoUbicacion", "");
                bc.Add("CodigoBulto", "");

                if (dm.ExecuteStoredResult("PDA_Incidencia_Rellenar", bc, ref dsResult, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    // The caller receives the collection that held the inputs, not dsResult.
                    ret.Data = bc;

                    return true;
                }
                else
                {
                    // The message prefers the DataManager's own ErrorMessage and falls back to the
                    // inner exception of LastException; the catch just below takes this throw and
                    // stores it in ret.LastException.
                    throw new InvalidOperationException((!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message), dm.LastException);
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        public static bool Generar(EntityObject Entity, object CodUbicacion, object CodBulto, int TipoIncidencia, int TipoTarea, DateTime Fecha, string Hora, object Observaciones, object Detalles, ref ProcessHelper ret)
        {
            BaseCollection bc = new BaseCollection();

            try
            {
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet dsResult = new DataSet();
                ArrayList lstValidConnection = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                // Warehouse and machine come from the session values currentAlmacen and
                // currentMaquina, not from the caller, so the procedure sees the logged-in
                // context.
                bc.Add("IdAlmacen", ret.ConfToken.UserSecurity["currentAlmacen"]);
                bc.Add("IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"]);
                bc.Add("CodUbicacion", CodUbicacion);
                // Calling ToString on CodBulto and Observaciones means a null argument raises
                // NullReferenceException, which the catch turns into a false return with that
                // exception in ret.LastException.
                bc.Add("CodBulto", CodBulto.ToString());
                bc.Add("TipoIncidencia", TipoIncidencia);
                bc.Add("TipoTarea", TipoTarea);
                bc.Add("Fecha", Fecha);
                bc.Add("Hora", Hora);
                bc.Add("Observaciones", Observaciones.ToString());
                // Detalles is passed unchanged under the key Detalle, whatever its type.
                bc.Add("Detalle", Detalles);

                if (dm.ExecuteStoredResult("PDA_Incidencia_Generar", bc, ref dsResult, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = bc;

                    return true;
                }
                else
                {
                    throw new InvalidOperationException((!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message), dm.LastException);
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
