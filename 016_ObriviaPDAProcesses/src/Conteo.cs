/*
 * Backs the inventory-count steps on the handheld, mapping each one to a single stored procedure.
 * Every method builds a new parameter collection, opens a DataManager on the DataConnectionString
 * context from ret, runs its procedure and, on success, returns that collection through ret.Data
 * so values the procedure writes back reach the caller. Failures are raised as
 * InvalidOperationException inside the try and turned by the catch into Success false with
 * LastException set. Methods share nothing but the ProcessHelper passed in, so any sequence such
 * as fetching a detail, validating readings and confirming must be kept by the caller, which
 * passes the ids between calls.
 */
using OBRIVIA.Data;
using OBRIVIA.Objects;
using OBRIVIA.Processing;
using OBRIVIA.Utilities.General;
using System;
using System.Data;
using System.Data.Common;

namespace ObriviaPDA_Processes
{
    public static class Conteo
    {
        /// <summary>
        /// Asks for the next inventory detail of a job, starting from the given job and detail ids.
        /// </summary>
        public static bool DameTrabajosInventarioPendientes(EntityObject Entity, int IdTrabajo, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                terminalCollection.Add("IdTrabajo", IdTrabajo);
                terminalCollection.Add("IdDocDetalle", IdDocDetalle);
                // HayBultos, HayArticulos and EsCiego start at 0 so the keys exist in the
                // collection; whatever the procedure leaves in them is what the caller gets back
                // in ret.Data.
                terminalCollection.Add("HayBultos", 0);
                terminalCollection.Add("HayArticulos", 0);
                terminalCollection.Add("EsCiego", 0);

                if (!dataManager.ExecuteStoredResult("pSGA_PDA_Trabajo_ProximoDetalleInventario", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {

                    // The procedure's message is used when present, otherwise the inner
                    // exception's message; the original exception is kept as the inner one so the
                    // catch records the full chain.
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }
                    ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Loads the data of one inventory detail. IdTrabajo is sent as 0 here, so only
        /// IdDocDetalle selects the detail, and an empty result is a warning, not a failure.
        /// </summary>
        public static bool DameDatosTrabajoInventario(EntityObject Entity, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);

                terminalCollection.Add("IdTrabajo", 0);
                terminalCollection.Add("IdDocDetalle", IdDocDetalle);
                terminalCollection.Add("HayBultos", 0);
                terminalCollection.Add("HayArticulos", 0);
                terminalCollection.Add("EsCiego", 0);
               
                // The empty success branch is deliberate in shape: only the failure path acts
                // here, and the result is examined after the if.
                if (dataManager.ExecuteStoredResult("pSGA_PDA_Trabajo_Datos_DetalleInventario", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }
                
                // The collection's IdDocDetalle decides the outcome after the call. If it reads 0
                // (for example the caller passed 0 and the procedure left it), the method returns
                // Success true with a warning and no Data; any other value returns the collection.
                if ((int)terminalCollection["IdDocDetalle"] == 0)
                {
                    ret.Success = true;
                    // The caller sees true in both branches, so WarningMessage is the only signal
                    // that no detail was found.
                    ret.WarningMessage = "No existen datos para el trabajo de inventario.";
                    return true;
                }
                else
                {
                    
                ret.Success = true;
                ret.Data = terminalCollection;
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


        /// <summary>
        /// Creates a count job for a location code, taking warehouse, employee and machine from the
        /// user session rather than from the caller.
        /// </summary>
        public static bool GeneraTrabajoConteo(EntityObject Entity, string CodigoUbicacion, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);

                terminalCollection.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                terminalCollection.Add("CodigoUbic", CodigoUbicacion);
                // Warehouse and employee are converted to int and throw if the session holds a
                // non-numeric value; the machine below is passed as the stored object without
                // conversion.
                terminalCollection.Add("IdEmpleado", Convert.ToInt32(ret.ConfToken.UserSecurity["currentReference"]));
                terminalCollection.Add("IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"]);


                if (dataManager.ExecuteStoredResult("PDA_GeneraConteoUbic", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }


                ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Voids one inventory reading by its id; the only key sent is IdDocLectura, and the
        /// collection is returned unchanged apart from what the procedure writes.
        /// </summary>
        public static bool EliminarLectura(EntityObject Entity, int IdDocLectura, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                terminalCollection.Add("IdDocLectura", IdDocLectura);

                if (dataManager.ExecuteStoredResult("pda_trabajo_anulalecturainventario", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }

                ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Validates one scanned reading against a job detail. Job, detail, reading and package
        /// ids, code, article, lot, property and quantity are all sent; CantRegularizar starts at 0
        /// for the procedure to fill.
        /// </summary>
        public static bool ValidarLecturaInventario(EntityObject Entity, int IdTrabajo, int IdDocDetalle, int IdDocLectura, object CodBarras, int IdBulto,
                                                   string IdArticulo, object Lote, object P1, decimal Cantidad, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);

                terminalCollection.Add("IdTrabajo", IdTrabajo);
                terminalCollection.Add("IdDocDetalle", IdDocDetalle);
                terminalCollection.Add("IdDocLectura", IdDocLectura);
                // CodBarras, Lote and P1 are objects converted with ToString, so a null in any of
                // them throws here and the method returns false with LastException set.
                terminalCollection.Add("CodBarras", CodBarras.ToString());
                terminalCollection.Add("IdBulto", IdBulto);
                terminalCollection.Add("IdArticulo", IdArticulo);
                terminalCollection.Add("Lote", Lote.ToString());
                terminalCollection.Add("P1", P1.ToString());
                // Cantidad is a decimal and goes in unconverted, unlike the object arguments
                // above.
                terminalCollection.Add("Cantidad", Cantidad);
                terminalCollection.Add("CantRegularizar", 0);

                if (dataManager.ExecuteStoredResult("PDA_Trabajo_ValidaLecturaInventario", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }


                ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Same parameters and flow as ValidarLecturaInventario plus a second property P2, added
        /// last, and a different procedure; changes to one usually need the same change in the
        /// other.
        /// </summary>
        public static bool ValidarLecturaInventarioP(EntityObject Entity, int IdTrabajo, int IdDocDetalle, int IdDocLectura, object CodBarras, int IdBulto,
                                                    string IdArticulo, object Lote, object P1,  decimal Cantidad, object P2, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);

                terminalCollection.Add("IdTrabajo", IdTrabajo);
                terminalCollection.Add("IdDocDetalle", IdDocDetalle);
                terminalCollection.Add("IdDocLectura", IdDocLectura);
                terminalCollection.Add("CodBarras", CodBarras.ToString());
                terminalCollection.Add("IdBulto", IdBulto);
                terminalCollection.Add("IdArticulo", IdArticulo);
                terminalCollection.Add("Lote", Lote.ToString());
                terminalCollection.Add("P1", P1.ToString());
                terminalCollection.Add("Cantidad", Cantidad);
                terminalCollection.Add("CantRegularizar", 0);
                terminalCollection.Add("P2", P2.ToString());
 
                if (dataManager.ExecuteStoredResult("PDA_Trabajo_ValidaLecturaInventarioPropiedades", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }


                ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Fetches the packages proposed for an inventory detail; only IdDocDetalle is sent and the
        /// collection comes back through ret.Data.
        /// </summary>
        public static bool DameBultosPropuestos(EntityObject Entity,  int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);

                terminalCollection.Add("IdDocDetalle", IdDocDetalle);
                

                if (dataManager.ExecuteStoredResult("pda_trabajo_inventario_bultoubicacion", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }


                ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Looks up a package by its code within the current warehouse from the session.
        /// </summary>
        public static bool BultoBuscarCodBarras(EntityObject Entity, string CodBulto, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                terminalCollection.Add("CodBulto", CodBulto);
                terminalCollection.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));


                if (dataManager.ExecuteStoredResult("pSGA_PDA_Bulto_BuscarPorCodigoBarras", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }

                ret.Success = true;
                ret.Data = terminalCollection;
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
        /// Confirms the readings of a detail. EsBulto is always false and IdDocLectura always 0, so
        /// only IdDocDetalle changes between calls.
        /// </summary>
        public static bool ConfirmarTrabajo(EntityObject Entity, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection terminalCollection = new BaseCollection();
            DataSet ds = new DataSet();
            try
            {
                DataManager dataManager = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                terminalCollection.Add("EsBulto", false);
                terminalCollection.Add("IdDocDetalle", IdDocDetalle);
                terminalCollection.Add("IdDocLectura", 0);


                if (dataManager.ExecuteStoredResult("PDA_Trabajo_ConfirmaLecturaInventario", terminalCollection, ref ds, "SQLInstruction,ErrorMsg"))
                {
                }
                else
                {
                    throw new System.InvalidOperationException(!string.IsNullOrEmpty(dataManager.ErrorMessage) ? dataManager.ErrorMessage : dataManager.LastException.InnerException.Message, dataManager.LastException);
                }

                ret.Success = true;
                ret.Data = terminalCollection;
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
