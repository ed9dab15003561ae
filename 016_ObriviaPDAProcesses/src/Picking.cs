/*
 * Static entry points for a handheld warehouse picking and put-away flow. Each public method gets
 * a ProcessHelper by ref and builds its own DataManager from the user's "DataConnectionString" SQL
 * context. It then runs inline queries or stored procedures and reports through ret.Success,
 * ret.Data, ret.WarningMessage and ret.LastException instead of throwing. The current warehouse
 * and machine come from ret.ConfToken.UserSecurity. Stored-procedure calls pass a BaseCollection
 * that is read back or returned as the result after the call. ProcesarLecturaPicking and
 * DameIdBultoDetalle are helpers: the first throws on failure and the second returns 0 on any
 * error.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using System.Data.SqlClient;
using OBRIVIA.Processing;
using OBRIVIA.Objects;
using System.Data;
using static ObriviaPDA_Processes.Ubicacion;


namespace ObriviaPDA_Processes
{
    /// <summary>
    /// The methods share no state, so they can be called in any order; each call opens its own
    /// DataManager.
    /// </summary>
    public static class Picking
    {
        /// <summary>
        /// Puts into ret.Data["LoteP"] the LoteInterno of the article's product definition, but
        /// only when the article has no lot control and has an IdDefProd. Example: with Lotes = 1,
        /// LoteP stays "" whatever the definition holds.
        /// </summary>
        public static bool SGA_PDA_Lote_P(EntityObject Entity, string IdArticulo, ref ProcessManager.ProcessHelper ret)
        {
            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            try
            {
                DataTable dt;
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();

                // A null IdArticulo is sent as "", so the query simply finds no row. With no row,
                // Lote stays false and the definition lookup below can still run.
                dt = dm.DataTable("SELECT Lotes FROM Articulos WHERE IdArticulo = @IdArticulo", new List<DbParameter> { dm.Parameter("@IdArticulo", IdArticulo ?? "") });
                Boolean Lote = false;
                String LoteP = "";
                if (dt.Rows.Count != 0)
                {
                    // A NULL Lotes value makes Convert.ToBoolean throw, and the catch reports that
                    // as a failed call.
                    Lote = Convert.ToBoolean(dt.Rows[0][0]);
                }
                var IdDefProd = "";
                // ISNULL turns a missing definition into '', so an empty IdDefProd means there is
                // nothing to look up.
                dt = dm.DataTable("SELECT ISNULL(IdDefProd,'') FROM Articulos WHERE IdArticulo = @IdArticulo", new List<DbParameter> { dm.Parameter("@IdArticulo", IdArticulo ?? "") });
                if (dt.Rows.Count != 0)
                {
                    IdDefProd = Convert.ToString(dt.Rows[0][0]);
                }
                // Articles that do carry lots skip the definition lookup entirely, so they always
                // get an empty LoteP.
                if (!Lote && IdDefProd != "")
                {
                    dt = dm.DataTable("SELECT ISNULL(LoteInterno,'') FROM DefinicionProd WHERE IdDefProd = @IdDefProd", new List<DbParameter> { dm.Parameter("@IdDefProd", IdDefProd) });
                    if (dt.Rows.Count != 0)
                    {
                        if (Convert.ToString(dt.Rows[0][0]) != "")
                        {
                            LoteP = Convert.ToString(dt.Rows[0][0]);
                        }
                    }
                }
                // LoteP is always set, as "" when no internal lot was found, so callers can read
                // the key without checking that it exists.
                data["LoteP"] = LoteP;
                ret.Success = true;
                ret.Data = data;
                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }
        /// <summary>
        /// Returns the stock of an article in the current warehouse and location, filtered by lot,
        /// P1 and P2, through a table-valued function. It also returns the lot and properties of
        /// the match when exactly one row is found.
        /// </summary>
        public static bool SGA_PDA_DameStockArticuloConP(EntityObject Entity, string IdArticulo, object NumLote, object P1, object P2, string IdUbicacion, ref ProcessManager.ProcessHelper ret)
        {
            //Añadido para pantallas tipo picking que necesiten leer datos, no especificado lote stock entrada
            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            try
            {
                DataTable dt;
                string sql_tabla = "Articulos_Almacenes_Lotes";
                // Convert.ToString(null) yields "", so null and empty filters count the same. Only
                // when all three filters are empty does the function read the per-location stock
                // table instead of the lots table.
                if (String.IsNullOrEmpty(Convert.ToString(NumLote)) && String.IsNullOrEmpty(Convert.ToString(P1)) && String.IsNullOrEmpty(Convert.ToString(P2)))
                {
                    sql_tabla = "Articulos_Stock_Ubicaciones";
                }
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                // The table name is put in as text because it can only be one of the two constants
                // above. The warehouse id is converted to int before it is formatted in. The
                // argument list stays open here, and the lines below finish it.
                var sql = string.Format("SELECT ISNULL(Stock, 0) AS Stock, Numlote, P1, P2 FROM dbo.funAlmacenes_Stock_Articulos('{0}',NULL,@IdArticulo,{1}, ", sql_tabla, Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                // @IdUbicacion is registered now because every path ends the call with it as the
                // last argument.
                var parameters = new List<DbParameter> { dm.Parameter("@IdArticulo", IdArticulo ?? ""), dm.Parameter("@IdUbicacion", IdUbicacion ?? "") };

                
                // Each optional filter adds either a parameter or NULL, so the function always
                // gets the same number of positional arguments. Example: lot "L1", empty P1 and P2
                // "X" gives "...,@NumLote , NULL, NULL , @P2, NULL,...,@IdUbicacion)".
                if (Convert.ToString(NumLote) != "")
                {
                    sql = sql + "@NumLote ";
                    parameters.Add(dm.Parameter("@NumLote", Convert.ToString(NumLote)));
                }
                else
                {
                    sql = sql + " Null ";
                }

                // P1 goes into the argument after an extra NULL, which stays NULL in both
                // branches.
                if (Convert.ToString(P1) != "")
                {
                    sql = sql + ", NULL, @P1 ";
                    parameters.Add(dm.Parameter("@P1", Convert.ToString(P1)));
                }
                else
                {
                    sql = sql + ", NULL, NULL ";
                }

                if (Convert.ToString(P2) != "")
                {
                    // After P2 come ten NULL arguments and then the location, whichever branch
                    // runs.
                    sql = sql + ", @P2, NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,@IdUbicacion)";
                    parameters.Add(dm.Parameter("@P2", Convert.ToString(P2)));
                }
                else
                {
                    sql = sql + ", Null, NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,@IdUbicacion)";
                }
                

                dt = dm.DataTable(sql, parameters);
                object _stock, _lote = "", _p1 = "", _p2 = "";
                // With no match, stock is 0 and the filters are echoed back, with empty ones as
                // null.
                if (dt.Rows.Count == 0)
                {
                    _stock = 0;
                    _lote = (string.IsNullOrEmpty(Convert.ToString(NumLote)) ? null : Convert.ToString(NumLote));
                    _p1 = (string.IsNullOrEmpty(Convert.ToString(P1)) ? null : Convert.ToString(P1));
                    _p2 = (string.IsNullOrEmpty(Convert.ToString(P2)) ? null : Convert.ToString(P2));
                }
                else
                {
                    // Lot, P1 and P2 are copied from the data only for a single row. With several
                    // rows they stay "" and only the total is meaningful. Example: rows with stock
                    // 5 and 3 give stock 8 and lote "".
                    if (dt.Rows.Count == 1)
                    {
                        _lote = dt.Rows[0][1];
                        _p1 = dt.Rows[0][2];
                        _p2 = dt.Rows[0][3];
                    }
                    // The query's ISNULL(Stock, 0) keeps NULL stock values out of this sum.
                    _stock = dt.Compute("Sum(Stock)", string.Empty);
                }
                data["stock"] = _stock;
                data["lote"] = _lote;
                data["p1"] = _p1;
                data["p2"] = _p2;
                ret.Success = true;
                ret.Data = data;
                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }


        /// <summary>
        /// Checks and records one picking read. With CheckStockDisponible set, a validation
        /// procedure runs first, and the read is recorded only if it reports stock. Otherwise the
        /// call succeeds with a warning that asks whether to regularize. Without the check, the
        /// read is recorded at once.
        /// </summary>
        public static bool ValidarEntradaPicking(EntityObject Entity, int IdTrabajo, string IdArticulo, object CodBarras, int Cantidad, string CodUbicacion, object Lote, bool CheckStockDisponible, object P1, object P2, ref ProcessManager.ProcessHelper ret)
        {
            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();

                // This context is handed to ProcesarLecturaPicking, which builds its own
                // DataManager from it.
                ArrayList sqlcontext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                if (CheckStockDisponible)
                {
                    // The validation procedure gets the full property set; properties P3 to P10
                    // are always sent empty.
                    data.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                    data.Add("CodUbicacion", CodUbicacion);
                    data.Add("CodBarras", CodBarras);
                    data.Add("IdArticulo", IdArticulo);
                    data.Add("P1", P1);
                    data.Add("Lote", Lote);
                    data.Add("Cantidad", Cantidad);
                    // The stock flag starts at 0 and is read back after the procedure runs to
                    // decide the branch.
                    data.Add("StockOK", 0);
                    data.Add("GeneraBulto", 0);
                    data.Add("IdEmbalaje", "");
                    data.Add("P2", P2);
                    data.Add("P3", "");
                    data.Add("P4", "");
                    data.Add("P5", "");
                    data.Add("P6", "");
                    data.Add("P7", "");
                    data.Add("P8", "");
                    data.Add("P9", "");
                    data.Add("P10", "");
                    // The then-branch is empty on purpose. On failure the DataManager's message is
                    // used, or else the inner exception's message, and the catch below turns it
                    // into a failed result.
                    if (dm.ExecuteStoredResult("PDA_Trabajo_ValidaEntradaPickingPropiedades", data, ref ds, "SQLInstruction,ErrorMsg"))
                        ;//ok
                    else
                        throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                    if (Convert.ToBoolean(data["StockOk"]))
                    {
                        // ProcesarLecturaPicking throws rather than returning false, so its errors
                        // also end up in the catch below.
                        var fs = ProcesarLecturaPicking(IdTrabajo, IdArticulo, CodBarras, Cantidad, CodUbicacion, Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]), ret.ConfToken.UserSecurity["currentMaquina"], Lote, P1, P2, sqlcontext);
                        ret.Success = true;
                        ret.Data = fs;
                        return true;
                    }
                    else
                    {
                        // This is still reported as success. The caller must notice
                        // WarningMessage, and ret.Data is not assigned in this branch.
                        ret.Success = true;
                        ret.WarningMessage = "No se ha encontrado stock en la ubicación introducida, ¿Desea regularizar?";
                        return true;
                    }
                }
                else
                {
                    var fs = ProcesarLecturaPicking(IdTrabajo, IdArticulo, CodBarras, Cantidad, CodUbicacion, Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]), ret.ConfToken.UserSecurity["currentMaquina"], Lote, P1, P2, sqlcontext);
                    ret.Success = true;
                    ret.Data = fs;
                    return true;
                }
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Records a picking read through a stored procedure and returns the collection after the
        /// call. Unlike the entry points, it throws InvalidOperationException on failure instead of
        /// filling a ProcessHelper. IdDocDetalle is sent as 0.
        /// </summary>
        public static OBRIVIA.Utilities.General.BaseCollection ProcesarLecturaPicking(int IdTrabajo, string IdArticulo, object CodBarras, int Cantidad, string CodUbicacion, int IdAlmacen, string Maquina, object Lote, object P1, object P2, ArrayList sqlcontext)
        {

            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            // The DataManager is created outside the try so the catch can read its ErrorMessage
            // and LastException.
            var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, sqlcontext);

            try
            {
                var ds = new DataSet();
                data.Add("IdTrabajo", IdTrabajo);
                data.Add("IdDocDetalle", 0);
                data.Add("IdAlmacen", IdAlmacen);
                data.Add("CodUbicacion", CodUbicacion);
                data.Add("IdMaquina", Maquina);
                data.Add("CodBarras", CodBarras);
                data.Add("IdArticulo", IdArticulo);
                data.Add("P1", P1);
                data.Add("Lote", Lote);
                data.Add("Cantidad", Cantidad);
                data.Add("IdEmbalaje", "");
                data.Add("P2", P2);
                data.Add("P3", "");
                data.Add("P4", "");
                data.Add("P5", "");
                data.Add("P6", "");
                data.Add("P7", "");
                data.Add("P8", "");
                data.Add("P9", "");
                data.Add("P10", "");
                if (dm.ExecuteStoredResult("PDA_Trabajo_ProcesaLecturaPickingPropiedades", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    return data;
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
            }
            catch (Exception)
            {
                // Any exception in the try, including the one thrown just above, is rethrown with
                // a message built from the DataManager's state.
                throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
            }
        }

       

        /// <summary>
        /// Finds an open picking job for the current machine (IdTipoMov 0, IdTipoTrabajo 1,
        /// IdEstado 2). If none exists, it succeeds with empty data and no warning. Otherwise it
        /// returns the job, the highest detail state and one of the job's locations, with a prompt
        /// about continuing the picking.
        /// </summary>
        public static bool DameTrabajosPickingPendientes(EntityObject Entity, ref ProcessManager.ProcessHelper ret)
        {
            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            DataTable dt;
            var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
            try
            {
               
                // Only the first returned job is used, even if the machine has several that match.
                dt = dm.DataTable("SELECT IdTrabajoAlm FROM Trabajos_Almacen WHERE IdTipoMov=0 AND IdTipoTrabajo=1 AND IdMaquina =@IdMaquina AND IdEstado=2" , new List<DbParameter> { dm.Parameter("@IdMaquina", ret.ConfToken.UserSecurity["currentMaquina"] ?? "") });
                if (dt.Rows.Count == 0)
                {
                    ret.Success = true;
                    ret.Data = data;
                    return true;
                }
                object _IdTrabajoAlm = dt.Rows[0][0];
                // ISNULL(MAX(...),0) always yields one row, so reading Rows[0] is valid even for a
                // job with no details, and that case gives 0.
                dt = dm.DataTable(string.Format("SELECT ISNULL(MAX(IdEstado),0) FROM Trabajos_Almacen_Detalle WHERE IdTrabajoAlm = {0}",dt.Rows[0][0]), null);
                
                object _IdEstado = dt.Rows[0][0];
                dt = dm.DataTable(string.Format("SELECT TOP 1 au.IdUbicacion, Codigo FROM Almacen_Ubicaciones au INNER JOIN Trabajos_Almacen_Detalle tad ON au.IdUbicacion = tad.IdUbicacion WHERE tad.IdTrabajoAlm = {0}", _IdTrabajoAlm), null);

                data["IdEstado"] =  _IdEstado;
                data["IdTrabajo"] = _IdTrabajoAlm;
                // If the job has no detail linked to a location, both location fields are null.
                data["IdUbicacion"] = dt.Rows.Count > 0 ? dt.Rows[0][0] : null;
                data["CodUbicacion"] = dt.Rows.Count > 0 ? dt.Rows[0][1] : null;
                ret.Success = true;
                // The warning is set whenever a pending job was found, so the device can ask
                // whether to resume it.
                ret.WarningMessage = "¿Desea seguir añadiendo artículos al picking?";
                ret.Data = data;
                return true;

            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Asks the procedure for the next detail of a job, starting from IdDocDetalle 0. The
        /// collection left after the call becomes ret.Data.
        /// </summary>
        public static bool ProximoDetalleTrabajo(EntityObject Entity, int IdTrabajo, ref ProcessManager.ProcessHelper ret)
{
            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                
                data.Add("IdTrabajo", IdTrabajo);
                data.Add("IdDocDetalle", 0);
                // ret.Data is replaced only on success; a failed call throws into the catch and
                // leaves it untouched.
                if (dm.ExecuteStoredResult("PDA_Trabajo_ProximoDetalleTrabajo", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ret.Data = data;
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                ret.Success = true;
                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Same pattern as ProximoDetalleTrabajo, but keyed on a document detail instead of a job.
        /// </summary>
        public static bool ProximoDetalleEntrada(EntityObject Entity, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                
                data.Add("IdDocDetalle", IdDocDetalle);
                if (dm.ExecuteStoredResult("PDA_Trabajo_ProximoDetalleEntrada", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ret.Data = data;
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                ret.Success = true;
                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Checks a location for a detail through PDA_Ubicacion_Disponible, in the current
        /// warehouse, with the detail's package id looked up first. Article "" and quantity 0 are
        /// sent, and the collection after the call is returned.
        /// </summary>
        public static bool ConfirmarDetalleEntrada(EntityObject Entity, int IdDocDetalle,string CodUbicacion,ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();

                // DameIdBultoDetalle returns 0 when no package is found or the lookup fails, so
                // this call never stops the confirmation.
                int _idbulto = DameIdBultoDetalle(IdDocDetalle, dm);
                
                data.Add("IdAlmacen",Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                data.Add("CodUbicacion",CodUbicacion);
                data.Add("IdDocDetalle", IdDocDetalle);
                data.Add("IdBulto", _idbulto);
                data.Add("IdArticulo", "");
                data.Add("Cantidad", 0);

                if (dm.ExecuteStoredResult("PDA_Ubicacion_Disponible", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ;	//if ok
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);

                ret.Success = true;
                ret.Data = data;

                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Looks up the package id of a detail through a join that only matches jobs having a child
        /// job (IdTrabajoPadre). It uses the caller's DataManager and takes the first row. Any
        /// exception gives 0: no rows gives an index error, and a non-int column fails the unboxing
        /// cast.
        /// </summary>
        public static int DameIdBultoDetalle(int IdDocDetalle, OBRIVIA.Data.DataManager dm)
        {
            try
            {
                DataTable dt = dm.DataTable("SELECT ISNULL(TAD.IdBulto,0) " +
                    "FROM Trabajos_Almacen_Detalle TAD " +
                    "INNER JOIN Trabajos_Almacen TA ON TAD.IdTrabajoAlm = TA.IdTrabajoAlm " +
                    "INNER JOIN Trabajos_Almacen TAH ON TA.IdTrabajoAlm = TAH.IdTrabajoPadre " +
                    "WHERE TAD.IdDoc = @IdDocDetalle", new List<DbParameter> { dm.Parameter("@IdDocDetalle", IdDocDetalle) });
                return (int)dt.Rows[0][0];
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// Runs two procedures in sequence on one DataManager. The first confirms the read at the
        /// destination, and the second finds the job's next detail. The second runs only if the
        /// first succeeded, and only the second's collection is returned.
        /// </summary>
        public static bool ConfirmarLecturaPickingDestino(EntityObject Entity,int IdDocDetalle,string CodUbicLectura,string ArticuloBultoLectura, object LoteLectura, Decimal CantidadLectura, object IdEmbalaje, int IdTrabajo, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
                // A separate collection keeps the confirmation's values from mixing into the
                // next-detail call.
                OBRIVIA.Utilities.General.BaseCollection data2 = new OBRIVIA.Utilities.General.BaseCollection();

                data.Add("IdDocDetalle", IdDocDetalle);
                data.Add("IdAlmacen", Convert.ToInt32(ret.ConfToken.UserSecurity["currentAlmacen"]));
                data.Add("CodUbicLectura",CodUbicLectura);
                data.Add("ArticuloBultoLectura",ArticuloBultoLectura);
                data.Add("LoteLectura",LoteLectura);
                data.Add("CantidadLectura",CantidadLectura);
                data.Add("IdEmbalaje", IdEmbalaje);

                if (dm.ExecuteStoredResult("PDA_Trabajo_ConfirmaLecturaPickingDestino", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ;	//if ok
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);

                data2.Add("IdTrabajo", IdTrabajo);
                data2.Add("IdDocDetalle", IdDocDetalle);
                // The same ds is passed again, so it holds whatever this second call leaves in it.
                if (dm.ExecuteStoredResult("PDA_Trabajo_ProximoDetalleTrabajo", data2, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ;	//if ok
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);

                ret.Success = true;
                // Callers receive the next-detail result, not the confirmation's output values.
                ret.Data = data2;

                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Closes the picking for a detail through PDA_Trabajo_Picking_Finalizar. Only the success
        /// flag is set, and ret.Data is not assigned.
        /// </summary>
        public static bool FinalizarPicking(EntityObject Entity, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection() { { "IdDocDetalle", IdDocDetalle } };

                if (dm.ExecuteStoredResult("PDA_Trabajo_Picking_Finalizar", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ;	//if ok
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);

                ret.Success = true;

                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Asks the procedure to move a detail to a new location and returns the detail id it
        /// leaves in the collection as ret.Data["NuevoIdDocDetalle"].
        /// </summary>
        public static bool BuscaNuevaUbicacion(EntityObject Entity, int IdDocDetalle, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection() { { "IdDocDetalle", IdDocDetalle } };
                
                if (dm.ExecuteStoredResult("PDA_Trabajo_BuscaNuevaUbicacion", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ;	//if ok
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);
                
                ret.Success = true;
                // This writes into the ret.Data the helper already has instead of assigning a new
                // collection. If ret.Data is null, the write throws and the catch reports failure.
                ret.Data["NuevoIdDocDetalle"] = data["IdDocDetalle"];
                
                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Returns the article's first stock unit, ordered by Nivel, as ret.Data["TipoCantidad"],
        /// with "Un" when that unit is empty. If the function returns no rows, indexing throws and
        /// the catch reports failure.
        /// </summary>
        public static bool DameTiposUnidades(EntityObject Entity, string IdArticulo,object IdEmbalaje, ref ProcessManager.ProcessHelper ret)
        {
            try
            {
                DataTable dt;
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                dt = dm.DataTable("SELECT TipoCantidad FROM dbo.funSGA_PDA_DameUnidades_Articulo(@IdArticulo, NULL) WHERE EsUnidadStock = 1  ORDER BY Nivel ", new List<DbParameter> { dm.Parameter("@IdArticulo", IdArticulo ?? "") });
                ret.Success = true;
                // ret.Success was already set to true, but an exception here reaches the catch,
                // which sets it back to false.
                ret.Data["TipoCantidad"] = dt.Rows[0][0].ToString() == "" ? "Un": dt.Rows[0][0];
                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

        /// <summary>
        /// Has pPDA_DameCantidadProducto convert a quantity read in a given unit, for an article,
        /// lot and packaging. The collection after the call becomes ret.Data.
        /// </summary>
        public static bool DameStockUnidades(EntityObject Entity, string IdArticulo, object NumLote,object IdEmbalaje,string Unidad_Leida, decimal Cantidad_Leida, ref ProcessManager.ProcessHelper ret)
        {
            //Dame Stock de layout de stock a nivel de unidad
            try
            {
                var dm = new OBRIVIA.Data.DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                var ds = new DataSet();
                OBRIVIA.Utilities.General.BaseCollection data = new OBRIVIA.Utilities.General.BaseCollection();
                data.Add("IdArticulo", IdArticulo);
                // NumLote and IdEmbalaje are turned into strings with ToString(), so a null
                // argument throws and the call is reported as failed.
                data.Add("NumLote", NumLote.ToString());
                data.Add("IdEmbalaje", IdEmbalaje.ToString());
                data.Add("Unidad_Leida", Unidad_Leida);
                data.Add("Cantidad_Leida", Cantidad_Leida);

                if (dm.ExecuteStoredResult("pPDA_DameCantidadProducto", data, ref ds, "SQLInstruction,ErrorMsg,SQLContext"))
                    ;
                else
                    throw new InvalidOperationException(!string.IsNullOrEmpty(dm.ErrorMessage) ? dm.ErrorMessage : dm.LastException.InnerException.Message, dm.LastException);

                
                ret.Success = true;
                ret.Data = data;

                return true;
            }
            catch (Exception exc)
            {
                ret.Success = false;
                ret.LastException = exc;
                return false;
            }
        }

    }
}
