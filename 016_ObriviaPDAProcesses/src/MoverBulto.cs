/*
 * Validates, places and finishes the movement of a bulto against warehouse work records. Validar
 * reads the newest Trabajos_Almacen_Detalle entry for the bulto and the state of that work in
 * Trabajos_Almacen, then either sets the Pregunta flag or rejects the bulto. Ubicar runs
 * PDA_Bulto_Ubicar and then reads the type columns of the resulting work. Finalizar runs the work
 * validation procedure with the session's warehouse, employee and machine. Each method returns its
 * BaseCollection in ret.Data and turns exceptions raised inside its try block into ret.Success
 * false with ret.LastException set.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.Common;

using OBRIVIA.Configuration;
using OBRIVIA.Data;
using OBRIVIA.Objects;
using static OBRIVIA.Processing.ProcessManager;
using OBRIVIA.Security;
using OBRIVIA.Utilities.General;

namespace ObriviaPDA_Processes
{
    public static class MoverBulto
    {

        public static bool Validar(EntityObject Entity, int IdBulto, ref ProcessHelper ret)
        {
            BaseCollection bc = new BaseCollection();
            DataTable dt;
            DataTable dtTrabajoAlm;
            // Unlike the other methods, Validar builds its DataManager before the try, so a
            // missing session or connection entry escapes as an exception instead of being
            // reported through ret.
            DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
            DataSet dsResult = new DataSet();

            try
            {
                // Both keys start at 0 and keep that value on every success path that does not
                // overwrite them, so callers always find them in ret.Data.
                bc.Add("Pregunta", 0);
                bc.Add("IdTrabajoAlm", 0);

                string sQry = $"SELECT TOP 1 IdTrabajoAlm FROM Trabajos_Almacen_Detalle WHERE IdBulto = {IdBulto.ToString()} ORDER BY IdTrabajoAlm DESC";

                dt = dm.DataTable(sQry);
                // TOP 1 with ORDER BY IdTrabajoAlm DESC picks the highest work id that lists this
                // bulto; when no row matches, the id is 0, the final else runs and the method
                // succeeds with Pregunta 0.
                int idTrabajoAlm = dt.Rows.Count != 0 ? Convert.ToInt32(dt.Rows[0]["IdTrabajoAlm"]) : 0;

                if (idTrabajoAlm != 0)
                {
                    bc["IdTrabajoAlm"] = idTrabajoAlm;

                    string sQry2 = $"SELECT IdEstado, IdMaquina FROM Trabajos_Almacen WHERE IdTrabajoAlm = {idTrabajoAlm.ToString()}";

                    dtTrabajoAlm = dm.DataTable(sQry2);

                    // Rows[0] assumes the work header exists; an empty result throws and ends as a
                    // false return. States 0 and 1 set Pregunta to 1, so IdTrabajoAlm 57 in state
                    // 1 returns Pregunta 1 and IdTrabajoAlm 57.
                    if (Convert.ToInt32(dtTrabajoAlm.Rows[0]["IdEstado"]) == 0 || Convert.ToInt32(dtTrabajoAlm.Rows[0]["IdEstado"]) == 1)
                    {
                        bc["Pregunta"] = 1;
                        ret.Success = true;
                        ret.Data = bc;

                        return true;
                    }

                    else if (Convert.ToInt32(dtTrabajoAlm.Rows[0]["IdEstado"]) == 2)
                    {
                        // Machines are compared as strings, so the stored IdMaquina must match the
                        // text form of the session's currentMaquina. A mismatch throws with a
                        // fixed message that the catch stores in ret.LastException, while a match
                        // succeeds with Pregunta 0.
                        if (Convert.ToString(dtTrabajoAlm.Rows[0]["IdMaquina"]) != Convert.ToString(ret.ConfToken.UserSecurity["currentMaquina"]))
                        {
                            throw new InvalidOperationException("El bulto leido está en un trabajo en curso de otra máquina.", dm.LastException);
                        }
                        else
                        {
                            ret.Success = true;
                            ret.Data = bc;
                            return true;
                        }
                    }

                    else
                    {
                        // Any state other than 0, 1 or 2 succeeds with Pregunta 0 and the found
                        // IdTrabajoAlm.
                        ret.Success = true;
                        ret.Data = bc;
                        return true;
                    }
                }
                else
                {
                    ret.Success = true;
                    ret.Data = bc;
                    return true;
                }
            }
            catch (Exception ex)
            {
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }

        public static bool Ubicar(EntityObject Entity, int IdBulto, ref ProcessHelper ret)
        {
            BaseCollection bc = new BaseCollection();

            try
            {
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet dsResult = new DataSet();
                ArrayList lstValidConnection = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                bc.Add("IdBulto", IdBulto);
                // IdTrabajo starts at 0 and is read back from bc after the procedure to look up
                // the work record.
                bc.Add("IdTrabajo", 0);

                if (dm.ExecuteStoredResult("PDA_Bulto_Ubicar", bc, ref dsResult, "SQLInstruction,ErrorMsg"))
                {
                    // If IdTrabajo is still 0 or no Trabajos_Almacen row matches, Rows[0] throws
                    // and the method reports failure even though the procedure already ran.
                    DataTable dt = dm.DataTable("SELECT IdTipoMov, IdTipoTrabajo FROM Trabajos_Almacen WHERE IdTrabajoAlm = " + Convert.ToInt32(bc["IdTrabajo"]));
                    // These two keys are added to bc so they travel back to the caller with
                    // IdBulto and IdTrabajo.
                    bc["IdTipoMov"] = Convert.ToInt32(dt.Rows[0]["IdTipoMov"]);
                    bc["IdTipoTrabajo"] = Convert.ToInt32(dt.Rows[0]["IdTipoTrabajo"]);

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

        public static bool Finalizar(EntityObject Entity, string CodUbicDestino, int Trabajo, ref ProcessHelper ret)
        {
            BaseCollection bc = new BaseCollection();

            try
            {
                DataManager dm = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet dsResult = new DataSet();
                ArrayList lstValidConnection = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;

                // Convert.ToInt32 turns a null session value into 0 rather than throwing, while a
                // non-numeric value raises a FormatException that the catch records.
                bc.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                bc.Add("CodUbicDestino", CodUbicDestino);
                bc.Add("IdEmpleado", Convert.ToInt32(ret.ConfToken.UserSecurity["currentReference"]));
                bc.Add("IdMaquina", Convert.ToString(ret.ConfToken.UserSecurity["currentMaquina"]));
                bc.Add("Trabajo", Trabajo);

                // On success bc carries the five inputs, and dsResult is not copied into ret.Data.
                if (dm.ExecuteStoredResult("PSGA_PDA_Trabajo_Validar_ALL", bc, ref dsResult, "SQLInstruction,ErrorMsg"))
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
