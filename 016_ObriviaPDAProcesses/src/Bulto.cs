/*
 * Wraps three stored-procedure calls for packages on the handheld: reading a destination location,
 * generating a package and validating a package code. Each method builds a fresh key-value
 * collection of parameters, opens a DataManager on the DataConnectionString context taken from
 * ret, runs one procedure and hands that same collection back through ret.Data, so the caller sees
 * whatever the call left in it. Results travel only through the ref ProcessHelper (Success, Data,
 * WarningMessage, LastException), and the bool return always equals the Success value set. The
 * methods share no state, so they can be called in any order.
 */
using OBRIVIA.Data;
using OBRIVIA.Objects;
using OBRIVIA.Processing;
using OBRIVIA.Utilities.General;
using System;
using System.Data;

namespace ObriviaPDA_Processes
{
    public static class Bulto
    {
        /// <summary>
        /// Looks up a scanned location code as a destination and returns the collection with two
        /// added display keys; any failure, including one while building the DataManager from ret,
        /// ends in the catch with Success false.
        /// </summary>
        public static bool LeerDestino(EntityObject Entity, string Codigo, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection terminalCollection = new BaseCollection();
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet ds = new DataSet();

                terminalCollection.Add("CodBarrasUbic", Codigo);

                // The third argument names the result columns the call is asked to report; the
                // same string is used by every call in these classes.
                if (dataManager.ExecuteStoredResult("pSGA_PDA_LeerBultoDestino", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {

                    // DescUbicResult is never added here, so this line depends on the procedure
                    // having written it into the collection. For Codigo "A-01-02" and
                    // DescUbicResult "Pasillo A" the text becomes "Ubicación leida :
                    // A-01-02-Pasillo A".
                    terminalCollection["UbicLeida"] = "Ubicación leida : " + Codigo + "-" + terminalCollection["DescUbicResult"] ;
                    
                    // Keeps the raw scanned code under its own key next to the display text, so
                    // callers need not parse it back out of UbicLeida.
                    terminalCollection["CodUbicLeida"] = Codigo;

                    ret.Success = true;
                    ret.Data = terminalCollection;
                
                return true;
                }
                else
                {
                    
                        // Thrown only to reach the catch below, which stores it in
                        // ret.LastException; the procedure's own message is preferred, and the
                        // inner exception's message is used when that is empty.
                        throw new InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                    }
            }
            catch (Exception ex)
            {
                // Every exception in the method, whether from the procedure, the DataManager setup
                // or the throw above, ends here as a failed result instead of escaping to the
                // caller.
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }

        }


        /// <summary>
        /// Creates or updates a package through one procedure call, sending the current warehouse
        /// from the user session along with the given values.
        /// </summary>
        public static bool Generar(EntityObject Entity, object IdBulto, object CodigoBulto, object IdUbicacion, object IdArticulo, object IdEmbalaje, object Lote, int Cantidad, object P1, object P2, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection terminalCollection = new BaseCollection();
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet ds = new DataSet();

                // IdBulto is passed as the raw object, while the other object arguments go through
                // ToString, so a null IdBulto reaches the procedure but a null in any of the
                // others throws here and becomes a failed result.
                terminalCollection.Add("IdBulto", IdBulto);
                terminalCollection.Add("CodigoBulto", CodigoBulto.ToString());
                // The warehouse comes from the session, not from the caller; a value that cannot
                // convert to int throws and is reported through the catch.
                terminalCollection.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                terminalCollection.Add("IdUbicacion", IdUbicacion.ToString());
                terminalCollection.Add("IdArticulo", IdArticulo.ToString());
                terminalCollection.Add("IdEmbalaje", IdEmbalaje.ToString());
                terminalCollection.Add("Lote", Lote.ToString());
                terminalCollection.Add("Cantidad", Cantidad);
                terminalCollection.Add("P1", P1.ToString());
                terminalCollection.Add("P2", P2.ToString());
                // P3 to P10 are always sent as empty strings, so the procedure receives ten P
                // slots with only the first two filled by the caller.
                terminalCollection.Add("P3", "");
                terminalCollection.Add("P4", "");
                terminalCollection.Add("P5", "");
                terminalCollection.Add("P6", "");
                terminalCollection.Add("P7", "");
                terminalCollection.Add("P8", "");
                terminalCollection.Add("P9", "");
                terminalCollection.Add("P10", "");

                if (dataManager.ExecuteStoredResult("pSGA_PDA_Bulto_Generar", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {

                    ret.Success = true;
                    ret.Data = terminalCollection;
                    
                    return true;
                }
                else
                {
                    
                        throw new InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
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
        /// Checks a package code in the current warehouse. Unlike the other methods, a failed
        /// procedure call is not an error: it still returns true with Success true.
        /// </summary>
        public static bool Validar(EntityObject Entity, string CodBulto, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                BaseCollection terminalCollection = new BaseCollection();
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet ds = new DataSet();

                terminalCollection.Add("CodBulto", CodBulto.ToString());
                terminalCollection.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                if (dataManager.ExecuteStoredResult("PDA_Bulto_Validar", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = terminalCollection;

                }
                else
                {
                    // A rejected code is reported as a warning, and ret.Data is left unset in this
                    // branch, so callers must check WarningMessage rather than expect the
                    // collection.
                    ret.Success = true;
                    ret.WarningMessage = !string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message;
                }

                return true;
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
