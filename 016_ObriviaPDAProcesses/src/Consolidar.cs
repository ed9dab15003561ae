/*
 * Runs the handheld-terminal steps for consolidating and repalletising packages (bultos) against
 * the database named by the session's "DataConnectionString" entry. Each method builds its own
 * DataManager, then either runs SQL directly or calls a stored procedure with a BaseCollection of
 * named values. The results come back through the ref ProcessHelper: Success, Data (the same
 * collection) and LastException, with the same bool returned. Several methods act on the
 * Terminal_Consolidar_Bultos rows of the session's "currentTerminal", so clearing, counting and
 * single deletions all work on one per-terminal set of readings. Validation failures are thrown
 * inside the try, so they reach the caller through the same catch as database errors.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using OBRIVIA.Data;
using OBRIVIA.Objects;
using OBRIVIA.Processing;
using OBRIVIA.Utilities;
using OBRIVIA.Utilities.General;

namespace ObriviaPDA_Processes
{
    /// <summary>
    /// Stateless holder of static process methods. No field is shared between calls, so every call
    /// opens its own DataManager and collection.
    /// </summary>
    public static class Consolidar
    {
        /// <summary>
        /// Clears every consolidation reading stored for the current terminal, whichever bulto it
        /// belongs to. Valor and Entity play no part in the statement.
        /// </summary>
        public static bool SGA_PDA_dll_Consolidar_BorrarInicial(EntityObject Entity, int Valor, ref ProcessManager.ProcessHelper ret)
        {
            // Stays empty and is still handed back as Data, so callers get an empty collection
            // rather than null.
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                oDM.ExecuteSql(@"DELETE FROM Terminal_Consolidar_Bultos WHERE IDTERMINAL = " + ret.ConfToken.UserSecurity["currentTerminal"]);

                // Success is set together with Data before returning true, so callers can check
                // either the return value or ret.Success.
                ret.Success = true;
                ret.Data = oColl;
                return true;

            }
            catch (Exception ex)
            {
                // The exception is stored, not rethrown. A caller learns of the failure only
                // through the false return, ret.Success and ret.LastException.
                ret.Success = false;
                ret.LastException = ex;
                return false;
            }
        }
        /// <summary>
        /// Undoes the preparation of one bulto through a stored procedure. The terminal and
        /// employee come from the session, and return of goods is always sent as false.
        /// </summary>
        public static bool SGA_PDA_dll_Manipular_Bultos_Despreparar(EntityObject Entity, int IdBulto, bool Completo, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                if (IdBulto != 0) //Campo obligatorio no vacío
                {
                    oColl.Add("IdBulto", IdBulto);
                    // A fixed false, so this path never asks the procedure to return goods,
                    // whatever the caller wants.
                    oColl.Add("DevolverMercancia", false);
                    oColl.Add("IdTerminal", ret.ConfToken.UserSecurity["currentTerminal"]);
                    oColl.Add("IdEmpleado", ret.ConfToken.UserSecurity["currentReference"]);
                    oColl.Add("Completo", Completo);
                    // Sent as 0 on every call. No job id is ever passed from the caller.
                    oColl.Add("IdTrabajo", 0);
                    // A false result means the procedure call failed. Its message is taken from
                    // oDM.ErrorMessage when that is non-empty, or else from the inner exception of
                    // oDM.LastException.
                    if (oDM.ExecuteStoredResult("PDA_Manipular_Bultos_Despreparar", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = oColl;
                        return true;
                    }
                    else
                    {
                        // If ErrorMessage is empty and LastException or its InnerException is
                        // null, the dereference throws instead, and the catch records that
                        // exception.
                        throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
                    }

                }
                else
                {
                    // Raised when IdBulto is 0. The inner exception is whatever oDM.LastException
                    // holds, and no command has run on this manager yet.
                    throw new InvalidOperationException("No existe el trabajo", oDM.LastException);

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
        /// Moves content from an origin bulto into a destination bulto through one procedure.
        /// Confirma travels as "Validar" and Repaletizado as "Repaletizacion", and both flags are
        /// passed through unchanged.
        /// </summary>
        public static bool SGA_PDA_dll_Manipular_Bultos_ConsolidarRepaletizar(EntityObject Entity, int IdBultoOrigen, int IdBultoDestino, bool BultoCompleto, bool Confirma, bool Repaletizado, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                // Ejecutar código
                if ((IdBultoOrigen != 0) && (IdBultoDestino != 0)) //Campo obligatorio no vacío
                {
                    oColl.Add("IdTerminal", ret.ConfToken.UserSecurity["currentTerminal"]);
                    oColl.Add("IdBultoO", IdBultoOrigen);
                    oColl.Add("IdBultoD", IdBultoDestino);
                    // BultoCompleto is sent under the key "Completo", which the Despreparar method
                    // also uses for its own flag.
                    oColl.Add("Completo", BultoCompleto);
                    oColl.Add("Validar", Confirma);
                    oColl.Add("Repaletizacion", Repaletizado);
                    if (oDM.ExecuteStoredResult("PDA_Manipular_Bultos_ConsolidarRepaletizar", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = oColl;
                        return true;
                    }
                    else
                    {
                        // The same fallback applies here: the data layer's message first, then the
                        // inner exception of its last exception.
                        throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
                    }

                }
                else
                {
                    throw new InvalidOperationException("Datos Inválidos", oDM.LastException);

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
        /// Looks up an article by barcode or id through a procedure. It then adds the decimals
        /// setting, the number of matching detail lines in the origin bulto, a lot when one can be
        /// inferred, and the quantity for that lot.
        /// </summary>
        public static bool SGA_PDA_dll_pda_articulo_bpcbarraspropiedades(EntityObject Entity, Object CodBarras1, string IdArticulo, string Descrip, int IdBultoOrigen, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                if ((Convert.ToString(CodBarras1) != "") || (IdArticulo != "")) //Campo obligatorio no vacío
                {
                    // The barcode is stored as text, so a numeric scan is sent as its string form.
                    oColl.Add("CodBarras", Convert.ToString(CodBarras1));
                    oColl.Add("IdArticulo", IdArticulo);
                    oColl.Add("DescripArticulo", Descrip);
                    // The property, packaging and description keys are all seeded with empty
                    // strings, so every key exists in the collection before the procedure runs.
                    oColl.Add("P1", "");
                    oColl.Add("DescripP1", "");
                    oColl.Add("IdEmbalaje", "");
                    oColl.Add("DescripEmbalaje", "");
                    oColl.Add("P2", "");
                    oColl.Add("DescripP2", "");
                    oColl.Add("P3", "");
                    oColl.Add("DescripP3", "");
                    oColl.Add("P4", "");
                    oColl.Add("DescripP4", "");
                    oColl.Add("P5", "");
                    oColl.Add("DescripP5", "");
                    oColl.Add("P6", "");
                    oColl.Add("DescripP6", "");
                    oColl.Add("P7", "");
                    oColl.Add("DescripP7", "");
                    oColl.Add("P8", "");
                    oColl.Add("DescripP8", "");
                    oColl.Add("P9", "");
                    oColl.Add("DescripP9", "");
                    oColl.Add("P10", "");
                    oColl.Add("DescripP10", "");
                    
                    // Only on success are the extra queries run. A failed lookup skips them and
                    // surfaces the data layer's message instead.
                    if (oDM.ExecuteStoredResult("PDA_Articulo_BuscarPorCodigoBarrasPropiedades", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                    {
                        // Discards whatever the procedure call placed in the DataSet. The later
                        // values come from the queries below, not from it.
                        mRetDS = new DataSet();

                        // ISNULL turns a null setting into 0. When the setting row is missing, the
                        // "NumDecimales" key is never added, and callers must cope with its
                        // absence.
                        DataTable mTable = oDM.DataTable("SELECT ISNULL(Valor,0) as NumDecimales FROM Lornevan_Configuracion WHERE Parametro = 'PIEZAS_DECIMALES'");
                        // Local default of 2 decimals, used only when no configuration row is
                        // found.
                        int count = 2;
                        if (mTable.Rows.Count != 0)
                        {
                            oColl["NumDecimales"] = mTable.Rows[0]["NumDecimales"];
                            count = Convert.ToInt32(mTable.Rows[0]["NumDecimales"]);
                        }

                        // COUNT without GROUP BY always yields exactly one row, so Rows[0] exists
                        // even when nothing matches, with cuenta 0. The bulto id is an int written
                        // into the text, while the article id goes in as a parameter, with null
                        // mapped to "".
                        DataTable mTableCount = oDM.DataTable("SELECT ISNULL(COUNT(IdArticulo), 0) AS cuenta FROM Bultos_Detalle WHERE IdBulto = " + IdBultoOrigen.ToString() + " AND IdArticulo = @IdArticulo",
                            new List<DbParameter> { oDM.Parameter("@IdArticulo", IdArticulo ?? "") });
                        oColl["cuenta"] = mTableCount.Rows[0]["cuenta"];
                        
                        // COUNT(NumLote) counts only non-null lots, so a row comes back only when
                        // the article has exactly one lotted line in the bulto. For example, lots
                        // A and B give no row and Lote ""; lot A plus a null-lot line gives Lote
                        // A.
                        DataTable mTableLote = oDM.DataTable("SELECT MIN(NumLote) as Lote FROM Bultos_Detalle WHERE IdBulto = " + IdBultoOrigen.ToString() + " AND IdArticulo = @IdArticulo GROUP BY IdBulto,IdArticulo HAVING COUNT(NumLote)=1",
                            new List<DbParameter> { oDM.Parameter("@IdArticulo", IdArticulo ?? "") });
                        // Carries the chosen lot into the quantity query, so the quantity always
                        // matches the Lote value returned.
                        string LoteInit = "";
                        if (mTableLote.Rows.Count != 0)
                        {
                            oColl["Lote"] = mTableLote.Rows[0]["Lote"];
                            LoteInit = Convert.ToString(mTableLote.Rows[0]["Lote"]);
                        }
                        else
                        {
                            // An empty lot here makes the quantity query below match lines whose
                            // lot is null or empty.
                            oColl["Lote"] = @"";
                            LoteInit = "";
                        }

                        // ISNULL maps null lots to "", so an empty LoteInit matches them. For
                        // example, a line with lot A and quantity 3 and a null-lot line with
                        // quantity 2 give Cantidad 3 when LoteInit is A.
                        DataTable mTableCantidad = oDM.DataTable("SELECT SUM(Cantidad) as Cantidad FROM Bultos_Detalle WHERE IdBulto = " + IdBultoOrigen.ToString() + " AND IdArticulo = @IdArticulo AND ISNULL(NumLote,'')= @NumLote",
                            new List<DbParameter> { oDM.Parameter("@IdArticulo", IdArticulo ?? ""), oDM.Parameter("@NumLote", LoteInit) });
                        // SUM without GROUP BY always returns one row, holding NULL when no line
                        // matches. In that case Cantidad carries a database null rather than the 0
                        // of the else branch.
                        if (mTableCantidad.Rows.Count != 0)
                        {
                            oColl["Cantidad"] = mTableCantidad.Rows[0]["Cantidad"];
                        }
                        else
                        {
                            oColl["Cantidad"] = 0;
                        }
                        
                        ret.Success = true;
                        ret.Data = oColl;
                        return true;
                    }
                    else
                    {
                        // Reached when the barcode lookup procedure reports failure. The message
                        // is chosen the same way as in the other procedure calls.
                        throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
                    }

                }
                else
                {
                    throw new InvalidOperationException("Datos Inválidos", oDM.LastException);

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
        /// Asks a procedure to fill a temporary property table for one article and the session's
        /// employee. The collection holding those two values is returned as Data.
        /// </summary>
        public static bool SGA_PDA_dll_PDA_RellenaTablaTempProp(EntityObject Entity, string IdArticulo, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                if (IdArticulo != "")
                {
                    oColl.Add("IdArticulo", IdArticulo);
                    oColl.Add("IdEmpleado", ret.ConfToken.UserSecurity["currentReference"]);
                    if (oDM.ExecuteStoredResult("pSGA_PDA_Valida_RellenaTablaTempProp", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = oColl;
                        return true;
                    }
                    else
                    {
                        throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
                    }

                }
                else
                {
                    throw new InvalidOperationException("Datos Inválidos", oDM.LastException);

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
        /// Returns the display names of stock properties P1 and P2 under the keys "P1" and "P2".
        /// IdArticulo only gates the call and is not used in either query.
        /// </summary>
        public static bool SGA_PDA_dll_pDescripArtPropiedadPick(EntityObject Entity, string IdArticulo, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();
                // Reused for both property lookups and replaced by each DataTable call.
                DataTable mTable = new DataTable();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                if (IdArticulo != "") //Campo obligatorio no vacío
                {
                    //Obtenemos descripción de la propiedad P1
                    mTable = oDM.DataTable("SELECT Descrip FROM PropiedadesStock WHERE IdPropiedad='P1'");
                    string pDescripP1 = "";
                    // Only the first row is read if several rows share the property id.
                    if (mTable.Rows.Count != 0)
                    {
                        pDescripP1 = Convert.ToString(mTable.Rows[0]["Descrip"]);
                    }
                    else
                    {
                        // Falls back to the property id itself. For example, with no P1 row in
                        // PropiedadesStock the caller receives "P1" as its description.
                        pDescripP1 = "P1";
                    }

                    //Obtenemos descripción de la propiedad P2
                    mTable = oDM.DataTable("SELECT Descrip FROM PropiedadesStock WHERE IdPropiedad='P2'");
                    string pDescripP2 = "";
                    if (mTable.Rows.Count != 0)
                    {
                        pDescripP2 = Convert.ToString(mTable.Rows[0]["Descrip"]);
                    }
                    else
                    {
                        pDescripP2 = "P2";
                    }

                    oColl.Add("P1", pDescripP1);
                    oColl.Add("P2", pDescripP2);
                    ret.Success = true;
                    ret.Data = oColl;
                    return true;
                }
                else
                {
                    // An empty article id is the only path that returns failure here without
                    // querying.
                    throw new InvalidOperationException("Datos Inválidos", oDM.LastException);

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
        /// Resolves descriptions for two property values of an article through a procedure. Unlike
        /// the other procedure calls, it has no input check.
        /// </summary>
        public static bool DameDescripcionPropiedades(EntityObject Entity, string IdArticulo, Object ValorPropiedad, Object ValorPropiedad2, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                oColl.Add("IdArticulo", IdArticulo);
                // Property ids are sent as the numbers 1 and 2, not as the "P1"/"P2" strings used
                // in PropiedadesStock.
                oColl.Add("IdPropiedad", 1);
                // ToString throws NullReferenceException when a property value is null. The catch
                // records this as a failed call.
                oColl.Add("ValorPropiedad", ValorPropiedad.ToString());
                oColl.Add("IdPropiedad2", 2);
                oColl.Add("ValorPropiedad2", ValorPropiedad2.ToString());
                if (oDM.ExecuteStoredResult("pDameDescripPropiedad_2", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                {
                    ret.Success = true;
                    ret.Data = oColl;
                    return true;
                }
                else
                {
                    throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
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
        /// Queries a bulto's job state by procedure. Job, state and machine are seeded with 0, 0
        /// and "" alongside the bulto id.
        /// </summary>
        public static bool SGA_PDA_dll_PDA_Bulto_EstadoTrabajo(EntityObject Entity, int IdBulto, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                if (IdBulto != 0) //Campo obligatorio no vacío
                {
                    oColl.Add("IdBulto", IdBulto);
                    oColl.Add("IdTrabajo", 0);
                    oColl.Add("IdEstado", 0);
                    oColl.Add("IdMaquina", "");
                    if (oDM.ExecuteStoredResult("PDA_Bulto_EstadoTrabajo", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = oColl;
                        return true;
                    }
                    else
                    {
                        throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
                    }

                }
                else
                {
                    throw new InvalidOperationException("Datos Inválidos", oDM.LastException);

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
        /// Checks one scanned reading against an origin bulto by procedure. It sends the session's
        /// warehouse, the barcode, the article, the lot, the quantity and all ten properties.
        /// </summary>
        public static bool SGA_PDA_dll_PDA_Bulto_ValidaLecturaConsProp(EntityObject Entity, int IdBultoOrigen, string CodBarras, string IdArticulo, Object P1, Object Lote, decimal Cantidad, Object P2, Object P3, Object P4, Object P5, Object P6, Object P7, Object P8, Object P9, Object P10, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                // Only the article id is checked. The barcode, lot and properties may be empty or
                // null and are passed on as received.
                if (IdArticulo != "") //Campo obligatorio no vacío
                {
                    oColl.Add("IdAlmacen", ret.ConfToken.UserSecurity["currentAlmacen"]);
                    oColl.Add("IdBultoOrigen", IdBultoOrigen);
                    oColl.Add("CodBarras", CodBarras);
                    oColl.Add("IdArticulo", IdArticulo);
                    // Property and lot values keep the object type the caller supplied, with no
                    // conversion to text as other methods do.
                    oColl.Add("P1", P1);
                    oColl.Add("Lote", Lote);
                    oColl.Add("Cantidad", Cantidad);
                    oColl.Add("P2", P2);
                    oColl.Add("P3", P3);
                    oColl.Add("P4", P4);
                    oColl.Add("P5", P5);
                    oColl.Add("P6", P6);
                    oColl.Add("P7", P7);
                    oColl.Add("P8", P8);
                    oColl.Add("P9", P9);
                    oColl.Add("P10", P10);
                    if (oDM.ExecuteStoredResult("PDA_Bulto_ValidaLecturaConsolidacionPropiedades", oColl, ref mRetDS, "SQLInstruction,ErrorMsg"))
                    {
                        ret.Success = true;
                        ret.Data = oColl;
                        return true;
                    }
                    else
                    {
                        throw new InvalidOperationException((!string.IsNullOrEmpty(oDM.ErrorMessage) ? oDM.ErrorMessage : oDM.LastException.InnerException.Message), oDM.LastException);
                    }

                }
                else
                {
                    throw new InvalidOperationException("Datos Inválidos", oDM.LastException);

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
        /// Reports how many consolidation readings the current terminal still holds. IdBulto is not
        /// used in the query, so the count covers every bulto read on this terminal.
        /// </summary>
        public static bool SGA_PDA_dll_finalizararticulo(EntityObject Entity, int IdBulto, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;
                

                // COUNT always returns one row, so Rows[0] below exists even when the terminal has
                // no readings.
                DataTable mTable = oDM.DataTable("SELECT COUNT(IdTerminal) as Cuenta FROM Terminal_Consolidar_Bultos WHERE IdTerminal = " + ret.ConfToken.UserSecurity["currentTerminal"]);
                

                //Ejecutar código
                oColl["cuenta"] = mTable.Rows[0]["cuenta"];

                ret.Success = true;
                ret.Data = oColl;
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
        /// Issues the same delete as SGA_PDA_dll_Consolidar_BorrarInicial. IdBulto does not narrow
        /// it, so every reading for the terminal is removed.
        /// </summary>
        public static bool SGA_PDA_dll_borrarlecturas(EntityObject Entity, int IdBulto, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                oDM.ExecuteSql(@"DELETE FROM Terminal_Consolidar_Bultos WHERE IdTerminal = " + ret.ConfToken.UserSecurity["currentTerminal"]);

                ret.Success = true;
                ret.Data = oColl;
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
        /// Removes a single reading, matched on terminal, origin bulto and detail line together.
        /// </summary>
        public static bool SGA_PDA_dll_BorrarLectura(EntityObject Entity, int IdBulto, int IdDetalle, ref ProcessManager.ProcessHelper ret)
        {
            BaseCollection oColl = new BaseCollection();
            try
            {
                //Declarar e inicializar variables
                DataManager oDM = new DataManager("DataConnectionString", false, ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext);
                DataSet mRetDS = new DataSet();


                //Declarar e inicializar variables locales
                ArrayList mDataContext = ret.ConfToken.UserSecurity.ConnectionStrings["DataConnectionString"].SQLContext;


                //Ejecutar código
                oDM.ExecuteSql(@"DELETE FROM Terminal_Consolidar_Bultos WHERE IdTerminal = " + ret.ConfToken.UserSecurity["currentTerminal"] + " AND IdBultoOrigen = " + IdBulto + " AND IdDetalle = " + IdDetalle);

                // Success does not mean a row was removed: a delete that matches nothing still
                // returns true.
                ret.Success = true;
                ret.Data = oColl;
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
