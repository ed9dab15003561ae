/*
 * Drives the handheld's warehouse processes against a real database, one process call at a time,
 * and checks the rows they leave. Each test instance picks a random warehouse number _almacen and
 * a random tag _tag. Every row it writes is keyed by one of them, which keeps tests apart and lets
 * Dispose delete those rows afterwards. Db runs raw SQL with positional @p parameters. Run packs
 * flat name/value arguments for ProcessManager, and Ok fails the test when a process reports
 * failure. Login must come first in each test, because AfterLogin stores the session values that
 * later processes read from the token.
 */
using System;
using System.Configuration;
using System.Data.Common;
using System.Linq;
using OBRIVIA.Configuration.Tokens;
using OBRIVIA.Processing;
using OBRIVIA.Utilities.General;
using Xunit;

namespace Backend.Tests
{
    /// <summary>
    /// The PDA warehouse processes (016), each run by its process name through ProcessManager as the handheld runs it,
    /// on the ERP warehouse stand-in (stubs/erp) with rows of the test's own warehouse.
    /// </summary>
    public class PdaTests : ProgramTest, IDisposable
    {
        static PdaTests()
        {
            // Outside ASP.NET, Mono's HttpUtility would swap the test configuration for one of machine.config alone.
            System.Web.Util.HttpEncoder.Current = new System.Web.Util.HttpEncoder();
        }

        /// <summary>
        /// The number falls between 100000 and 999998, since Next's upper bound is exclusive. Tests
        /// also reuse it as a terminal, order, expedition and purchase order id, so Dispose can
        /// find those rows by the same value.
        /// </summary>
        private readonly int _almacen = new Random().Next(100000, 999999);
        /// <summary>
        /// Six hex characters of a GUID. They end every item id and sit inside every location code,
        /// so Dispose can delete item rows with LIKE '%' + tag.
        /// </summary>
        private readonly string _tag = Guid.NewGuid().ToString("N").Substring(0, 6);

        private static object Db(string sql, params object[] values)
        {
            ConnectionStringSettings settings = ConfigurationManager.ConnectionStrings["DataConnectionString"];
            using (DbConnection connection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection())
            {
                connection.ConnectionString = settings.ConnectionString;
                connection.Open();
                DbCommand cmd = connection.CreateCommand();
                cmd.CommandText = sql;
                for (int i = 0; i < values.Length; i++)
                {
                    DbParameter p = cmd.CreateParameter();
                    p.ParameterName = "@p" + i;
                    p.Value = values[i];
                    cmd.Parameters.Add(p);
                }
                return cmd.ExecuteScalar();
            }
        }

        private static ProcessManager.ProcessHelper Run(string process, ConfToken token, params object[] nameValues)
        {
            // Arguments are read as name, value pairs. For example, ("Codigo", "C1", "X", 2) gives
            // two pairs, and an odd final value is dropped by the integer division.
            KeyValuePairs[] ps = Enumerable.Range(0, nameValues.Length / 2).Select(i => new KeyValuePairs((string)nameValues[2 * i], nameValues[2 * i + 1])).ToArray();
            return new ProcessManager(process, token).run(null, ps, true);
        }

        private static ProcessManager.ProcessHelper Ok(ProcessManager.ProcessHelper ret)
        {
            // The assertion message is the process's last exception, so a failing step says why it
            // failed.
            Assert.True(ret.Success, ret.LastException?.ToString());
            return ret;
        }

        /// <summary>A location of the test's warehouse with the code C + tag + n.</summary>
        private string Ubicacion(int n)
        {
            // The description "Hueco n" is what location reads echo back, as in "Ubicación leida :
            // <code>-Hueco 1".
            Db("INSERT INTO Almacen_Ubicaciones (IdAlmacen, IdUbicacion, Codigo, Descrip) VALUES (@p0, @p1, @p2, @p3)", _almacen, n, Cod(n), "Hueco " + n);
            return Cod(n);
        }

        /// <summary>
        /// For example, tag "a1b2c3" and n 2 give "Ca1b2c32".
        /// </summary>
        private string Cod(int n) => "C" + _tag + n;

        /// <summary>
        /// The item id is name + tag, and the barcode is "84" + id, which UtilitiesBindFindAndMark
        /// searches for. A stock row is written only when the stock is not 0, at location
        /// ubicacion, which defaults to 0.
        /// </summary>
        private string Articulo(string name, decimal stock = 0, int ubicacion = 0)
        {
            string id = name + _tag;
            Db("INSERT INTO Articulos (IdArticulo, Descrip, CodBarras) VALUES (@p0, @p1, @p2)", id, "Artículo " + name, "84" + id);
            if (stock != 0) Db("INSERT INTO Articulos_Stock_Ubicaciones (IdAlmacen, IdUbicacion, IdArticulo, Stock) VALUES (@p0, @p1, @p2, @p3)", _almacen, ubicacion, id, stock);
            return id;
        }

        /// <summary>
        /// Returns the stored stock, or null when the item has no row at that location. Tests
        /// compare it with decimal literals such as 10m.
        /// </summary>
        private object Stock(string articulo, int ubicacion) =>
            Db("SELECT Stock FROM Articulos_Stock_Ubicaciones WHERE IdAlmacen = @p0 AND IdUbicacion = @p1 AND IdArticulo = @p2", _almacen, ubicacion, articulo);

        /// <summary>The handheld's sign-in: the user's ERP employee and branch, then AfterLogin on the terminal and the test's machine.</summary>
        private ConfToken Login(string machine = "M", int empleado = 41, int terminal = 7)
        {
            // The employee goes in currentReference and the branch, fixed at "2", in
            // currentSubReference. The machine is an item of the test with a machine row of type
            // 3, subtype 1. AfterLogin receives warehouse, terminal and machine and fills the
            // token with currentIdDocSesion, currentAlmacen and currentNombreMaquina, as
            // PdaSessionOpensChecksAndCloses checks.
            ConfToken token = OBRIVIA.Web.GlobalVars.CreateConfToken("admin");
            token.UserSecurity.DefaultVars["currentUserLogin"] = "admin";
            token.UserSecurity.DefaultVars["currentReference"] = empleado.ToString();
            token.UserSecurity.DefaultVars["currentSubReference"] = "2";
            string maquina = Articulo(machine);
            Db("INSERT INTO Articulos_Maquinas (IdArticulo, IdTipoMaquina, IdSubtipoMaq) VALUES (@p0, 3, 1)", maquina);
            Ok(Run("AfterLogin", token, "IdAlmacen", _almacen, "IdTerminal", terminal, "IdMaquina", maquina));
            return token;
        }

        /// <summary>Removes the rows of the test's warehouse, terminal, items and notice.</summary>
        public void Dispose()
        {
            // Child rows are deleted before their parents. They are found only by joining to a
            // parent's IdAlmacen, so once the parents are gone they could no longer be reached.
            Db("DELETE r FROM Terminal_Consolidar_Bultos r JOIN Bultos b ON b.IdBulto = r.IdBultoOrigen WHERE b.IdAlmacen = @p0", _almacen);
            Db("DELETE d FROM Bultos_Detalle d JOIN Bultos b ON b.IdBulto = d.IdBulto WHERE b.IdAlmacen = @p0", _almacen);
            Db("DELETE d FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm WHERE t.IdAlmacen = @p0", _almacen);
            Db("DELETE d FROM TempAsis_Pda_Recepcion_DocsRecep d JOIN TempAsis_PDA_Recepcion_Cabecera c ON c.IdAsistente = d.IdAsistente WHERE c.IdAlmacen = @p0", _almacen);
            foreach (string table in new[] { "Bultos", "Trabajos_Almacen", "Articulos_Stock_Ubicaciones", "Almacen_Ubicaciones", "Sesiones_PDA", "Pedidos_Compra", "Albaranes_Compra",
                "TempAsis_PDA_Recepcion_Cabecera", "Incidencias" })
                Db("DELETE FROM " + table + " WHERE IdAlmacen = @p0", _almacen);
            // The tests bind a terminal numbered _almacen, so that binding is found by the
            // warehouse number.
            Db("DELETE FROM Terminales_Empleados WHERE IdTerminal = @p0", _almacen);
            // The notice carries no warehouse, so it is found by its text, which is the tag.
            Db("DELETE FROM Avisos WHERE Texto = @p0", _tag);
            foreach (string table in new[] { "Articulos_Maquinas", "Articulos", "Albaranes_Compra_Lineas", "TempAsis_PDA_Recepcion_Lineas", "Trabajos_Almacen_Lecturas", "Temp_Propiedades" })
                Db("DELETE FROM " + table + " WHERE IdArticulo LIKE @p0", "%" + _tag);
        }

        /// <summary>
        /// Two logins give two tokens. The second uses employee and terminal _almacen + 1, so the
        /// rows each handheld writes can be told apart by employee or terminal.
        /// </summary>
        [Fact]
        public void TwoHandheldsWorkEachUnderItsOwnSession()
        {
            ConfToken[] pda = { Login("M", _almacen, _almacen), Login("M2", _almacen + 1, _almacen + 1) };
            Ubicacion(1);
            string art = Articulo("H");
            // One package of 10 units of the item per handheld, both at location 1.
            int[] bulto = pda.Select<ConfToken, int>(t => Convert.ToInt32(Ok(Run("Bulto_Generar", t, "IdBulto", 0, "CodigoBulto", "", "IdUbicacion", 1, "IdArticulo", art, "IdEmbalaje", "",
                "Lote", "", "Cantidad", 10, "P1", "", "P2", "")).Data["IdBulto"])).ToArray();
            // The two handhelds' calls alternate ten times. Each step of one runs between steps of
            // the other, so a value kept outside the token would reach the wrong handheld.
            for (int i = 0; i < 10; i++)
                for (int h = 0; h < 2; h++)
                {
                    Ok(Run("Bulto_LeerDestino", pda[h], "Codigo", Cod(1)));
                    object trabajo = Ok(Run("MoverBulto_Ubicar", pda[h], "IdBulto", bulto[h])).Data["IdTrabajo"];
                    // The put-away job is recorded under the employee of the handheld that asked
                    // for it.
                    Assert.Equal(_almacen + h, Db("SELECT IdEmpleado FROM Trabajos_Almacen WHERE IdTrabajoAlm = @p0", trabajo));
                    Ok(Run("Consolidar_SGA_PDA_dll_PDA_Bulto_ValidaLecturaConsProp", pda[h], "IdBultoOrigen", bulto[h], "CodBarras", "", "IdArticulo", art, "P1", "", "Lote", "",
                        "Cantidad", 1m, "P2", "", "P3", "", "P4", "", "P5", "", "P6", "", "P7", "", "P8", "", "P9", "", "P10", ""));
                }
            // The second handheld's ten reads of 1 unit all land under its own terminal and
            // package: 10 rows.
            Assert.Equal(10L, Convert.ToInt64(Db("SELECT COUNT(*) FROM Terminal_Consolidar_Bultos WHERE IdTerminal = @p0 AND IdBultoOrigen = @p1", _almacen + 1, bulto[1])));
        }

        [Fact]
        public void PdaSessionOpensChecksAndCloses()
        {
            ConfToken token = Login();
            string sesion = token.UserSecurity["currentIdDocSesion"];
            Assert.Equal("Artículo M", token.UserSecurity["currentNombreMaquina"]);
            Assert.Equal(_almacen.ToString(), token.UserSecurity["currentAlmacen"]);
            // Logging in leaves an open session row for the application Backend.
            Assert.Equal(1L, Convert.ToInt64(Db("SELECT Abierta FROM Sesiones_PDA WHERE IdDocSesion = @p0 AND IdAplicacion = 'Backend'", sesion)));

            // Validating the current session id returns no script.
            var ret = Ok(Run("Session_PDAValidaSesion", token, "IdDocSesionJS", int.Parse(sesion)));
            Assert.Null(ret.JSCode);
            // A different id (+1000) returns script that runs AfterLogin again.
            ret = Ok(Run("Session_PDAValidaSesion", token, "IdDocSesionJS", int.Parse(sesion) + 1000));
            Assert.Contains("execProcess('AfterLogin'", ret.JSCode);

            Ok(Run("AfterLogout", token));
            // AfterLogout marks the session closed, and validating it afterwards gives a warning
            // instead of script.
            Assert.Equal(0L, Convert.ToInt64(Db("SELECT Abierta FROM Sesiones_PDA WHERE IdDocSesion = @p0", sesion)));
            ret = Ok(Run("Session_PDAValidaSesion", token, "IdDocSesionJS", int.Parse(sesion)));
            Assert.NotEmpty(ret.WarningMessage);
        }

        [Fact]
        public void ReceptionWizardMakesTheReceiptNote()
        {
            ConfToken token = Login();
            Ubicacion(1);
            string art = Articulo("R");
            // A purchase order whose id is the warehouse number, from supplier "P" + tag.
            Db("INSERT INTO Pedidos_Compra (IdPedido, IdProveedor, IdAlmacen) VALUES (@p0, @p1, @p2)", _almacen, "P" + _tag, _almacen);
            // Opens the wizard's header with the receiving location "1" and returns the wizard id
            // that each later step takes.
            var ret = Ok(Run("Recepciones_AsistenteCabeceraCrear", token, "IdProveedor", "P" + _tag, "NumAlbProv", "A-1", "FechaAlb", DateTime.Today,
                "IdUbicacionRecepcion", "1", "GenerarOrdenRecep", false, "Actualizar_Albaranes", false, "IdOrdenRecepcion", 0));
            int asistente = Convert.ToInt32(ret.Data["IdAsistente"]);
            Ok(Run("Recepciones_SeleccionPedido", token, "IdDocObjeto", _almacen, "Seleccionado", true, "IdAsistente", asistente, "Objeto", "Pedido"));
            Ok(Run("Recepciones_AsistenteLineaAgregar", token, "IdAsistente", asistente, "IdArticulo", art, "Cantidad", 3, "NumLoteProv", "L1", "P1", "", "P2", ""));
            // With line and detail 0, every line of the wizard is removed, as the count of 0 below
            // shows.
            Ok(Run("Recepciones_EliminarLecturas", token, "IdLinea", 0, "IdDetalle", 0, "IdAsistente", asistente));
            Assert.Equal(0L, Convert.ToInt64(Db("SELECT COUNT(*) FROM TempAsis_PDA_Recepcion_Lineas WHERE IdAsistente = @p0", asistente)));
            // The note is built from this second line alone: 5 units, not 3 + 5.
            Ok(Run("Recepciones_AsistenteLineaAgregar", token, "IdAsistente", asistente, "IdArticulo", art, "Cantidad", 5, "NumLoteProv", "L1", "P1", "", "P2", ""));
            ret = Ok(Run("Recepciones_GenerarAlbaran", token, "IdAsistente", asistente));
            // The note line holds 5, location 1 gains 5 units of lot L1, and the order has nothing
            // left pending.
            Assert.Equal(5m, Convert.ToDecimal(Db("SELECT Cantidad FROM Albaranes_Compra_Lineas WHERE IdAlbaran = @p0", ret.Data["IdAlbaran"])));
            Assert.Equal(5m, Convert.ToDecimal(Db("SELECT Stock FROM Articulos_Stock_Ubicaciones WHERE IdAlmacen = @p0 AND IdUbicacion = 1 AND IdArticulo = @p1 AND NumLote = 'L1'", _almacen, art)));
            Assert.Equal(0L, Convert.ToInt64(Db("SELECT Pendiente FROM Pedidos_Compra WHERE IdPedido = @p0", _almacen)));
        }

        [Fact]
        public void PackagesAreCreatedMovedTransferredAndConsolidated()
        {
            ConfToken token = Login();
            Ubicacion(1); Ubicacion(2); Ubicacion(3);
            string art = Articulo("B");
            var ret = Ok(Run("Bulto_LeerDestino", token, "Codigo", Cod(1)));
            // A known location code is echoed as "Ubicación leida : " + code + "-" + description.
            Assert.Equal("Ubicación leida : " + Cod(1) + "-Hueco 1", ret.Data["UbicLeida"]);
            Assert.False(Run("Bulto_LeerDestino", token, "Codigo", "nowhere").Success);
            // IdBulto 0 and an empty code make a new package. Its 10 units are added to the stock
            // of location 1.
            ret = Ok(Run("Bulto_Generar", token, "IdBulto", 0, "CodigoBulto", "", "IdUbicacion", 1, "IdArticulo", art, "IdEmbalaje", "", "Lote", "", "Cantidad", 10, "P1", "", "P2", ""));
            int bulto = Convert.ToInt32(ret.Data["IdBulto"]);
            string codigo = (string)ret.Data["CodigoBulto"];
            Assert.Equal(10m, Stock(art, 1));
            Assert.Equal(Cod(1), Ok(Run("Bulto_Validar", token, "CodBulto", codigo)).Data["CodUbicacion"]);
            // An unknown package code still succeeds, but with a warning.
            Assert.NotNull(Ok(Run("Bulto_Validar", token, "CodBulto", "none")).WarningMessage);

            // Move: a put-away job for the package, dropped at location 2.
            ret = Ok(Run("MoverBulto_Ubicar", token, "IdBulto", bulto));
            // The put-away job is of type 2.
            Assert.Equal(2, ret.Data["IdTipoTrabajo"]);
            Ok(Run("MoverBulto_Finalizar", token, "CodUbicDestino", Cod(2), "Trabajo", ret.Data["IdTrabajo"]));
            Assert.Equal(0m, Stock(art, 1));
            // Finishing at location 2 moves all 10 units from location 1 to location 2.
            Assert.Equal(10m, Stock(art, 2));

            // Transfer: a job with the package's line, read at location 2 and dropped at 3.
            int trabajo = Convert.ToInt32(Db("INSERT INTO Trabajos_Almacen (IdTipoTrabajo, IdAlmacen) VALUES (3, @p0) RETURNING IdTrabajoAlm", _almacen));
            Db("INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdBulto, IdUbicacion) VALUES (@p0, @p1, 2)", trabajo, bulto);
            Assert.Equal(bulto, Convert.ToInt32(Ok(Run("Traspaso_SGA_PDA_dll_Bulto_BuscarPorCodigoBarras", token, "CodBulto", codigo)).Data["IdBulto"]));
            // With IdDocDetalle 0, the process gives the job's first line and the code of the
            // location to read.
            ret = Ok(Run("Traspaso_SGA_PDA_dll_Traspaso_Continuar", token, "IdTrabajoAlm", trabajo, "IdDocDetalle", 0));
            Assert.Equal(Cod(2), ret.Data["CodUbicacion"]);
            Ok(Run("Traspaso_SGA_PDA_dll_Trabajo_Traspaso_ConfirmaLecturaBulto", token, "IdDocDetalle", ret.Data["IdDocDetalle"], "CodUbicLect", Cod(2), "CodBultoLect", codigo));
            // The package's read at location 2 is confirmed, then the drop at location 3 moves its
            // 10 units there.
            Ok(Run("Traspaso_SGA_PDA_dll_Trabajo_Traspaso_Validar", token, "idTrabajo", trabajo, "CodUbicLect", Cod(3)));
            Assert.Equal(10m, Stock(art, 3));

            // Consolidate: 4 units read out of the package into a new one at location 1.
            int destino = Convert.ToInt32(Ok(Run("Bulto_Generar", token, "IdBulto", 0, "CodigoBulto", "", "IdUbicacion", 1, "IdArticulo", art, "IdEmbalaje", "", "Lote", "", "Cantidad", 1, "P1", "", "P2", "")).Data["IdBulto"]);
            // Clears consolidation reads left from before.
            Ok(Run("Consolidar_SGA_PDA_dll_Consolidar_BorrarInicial", token, "Valor", 0));
            Ok(Run("Consolidar_SGA_PDA_dll_PDA_Bulto_ValidaLecturaConsProp", token, "IdBultoOrigen", bulto, "CodBarras", "", "IdArticulo", art, "P1", "", "Lote", "", "Cantidad", 4m,
                "P2", "", "P3", "", "P4", "", "P5", "", "P6", "", "P7", "", "P8", "", "P9", "", "P10", ""));
            // 7 more units are refused, because 4 + 7 = 11 exceeds the 10 in the package.
            Assert.False(Run("Consolidar_SGA_PDA_dll_PDA_Bulto_ValidaLecturaConsProp", token, "IdBultoOrigen", bulto, "CodBarras", "", "IdArticulo", art, "P1", "", "Lote", "",
                "Cantidad", 7m, "P2", "", "P3", "", "P4", "", "P5", "", "P6", "", "P7", "", "P8", "", "P9", "", "P10", "").Success);
            Assert.Equal(1L, Convert.ToInt64(Ok(Run("Consolidar_SGA_PDA_dll_finalizararticulo", token, "IdBulto", bulto)).Data["cuenta"]));
            // Moving the 4 units read gives 10 - 4 = 6 in the source package at location 3, and 1
            // + 4 = 5 in the destination at location 1.
            Ok(Run("Consolidar_SGA_PDA_dll_Manipular_Bultos_ConsolidarRepaletizar", token, "IdBultoOrigen", bulto, "IdBultoDestino", destino, "BultoCompleto", false, "Confirma", true, "Repaletizado", false));
            Assert.Equal(6m, Convert.ToDecimal(Db("SELECT SUM(Cantidad) FROM Bultos_Detalle WHERE IdBulto = @p0", bulto)));
            Assert.Equal(5m, Convert.ToDecimal(Db("SELECT SUM(Cantidad) FROM Bultos_Detalle WHERE IdBulto = @p0", destino)));
            Assert.Equal(6m, Stock(art, 3));
            Assert.Equal(5m, Stock(art, 1));
        }

        [Fact]
        public void StockCountSetsTheStockOfTheLocation()
        {
            ConfToken token = Login();
            Ubicacion(1);
            // The location holds 8 units of the item.
            string art = Articulo("I", 8, 1);
            var ret = Ok(Run("Conteo_GeneraTrabajoConteo", token, "CodigoUbicacion", Cod(1)));
            int detalle = Convert.ToInt32(ret.Data["IdDocDetalle"]);
            ret = Ok(Run("Conteo_DameDatosTrabajoInventario", token, "IdDocDetalle", detalle));
            // The count job reports items because the location holds stock.
            Assert.Equal(1, ret.Data["HayArticulos"]);
            ret = Ok(Run("Conteo_ValidarLecturaInventario", token, "IdTrabajo", ret.Data["IdTrabajo"], "IdDocDetalle", detalle, "IdDocLectura", 0, "CodBarras", "", "IdBulto", 0,
                "IdArticulo", art, "Lote", "", "P1", "", "Cantidad", 5m));
            // The regularisation is counted minus stored: 5 - 8 = -3.
            Assert.Equal(-3m, Convert.ToDecimal(ret.Data["CantRegularizar"]));
            Ok(Run("Conteo_ConfirmarTrabajo", token, "IdDocDetalle", detalle));
            Assert.Equal(5m, Stock(art, 1));
            // Once the job is confirmed, asking for its data again gives a warning.
            Assert.NotNull(Ok(Run("Conteo_DameDatosTrabajoInventario", token, "IdDocDetalle", detalle)).WarningMessage);
        }

        [Fact]
        public void PickingChecksTheStockOfTheLocation()
        {
            ConfToken token = Login();
            Ubicacion(1); Ubicacion(2);
            string art = Articulo("K", 4, 1);
            // Asking for 9 units where 4 are stored still succeeds, but only with this warning
            // offering to regularise.
            var ret = Ok(Run("Picking_ValidarEntradaPicking", token, "IdTrabajo", 0, "IdArticulo", art, "CodBarras", "", "Cantidad", 9, "CodUbicacion", Cod(1), "Lote", "",
                "CheckStockDisponible", true, "P1", "", "P2", ""));
            Assert.Equal("No se ha encontrado stock en la ubicación introducida, ¿Desea regularizar?", ret.WarningMessage);
            // 3 of the 4 units are accepted. With IdTrabajo 0 a job is created, and its id and
            // line come back.
            ret = Ok(Run("Picking_ValidarEntradaPicking", token, "IdTrabajo", 0, "IdArticulo", art, "CodBarras", "", "Cantidad", 3, "CodUbicacion", Cod(1), "Lote", "",
                "CheckStockDisponible", true, "P1", "", "P2", ""));
            object trabajo = ret.Data["IdTrabajo"], detalle = ret.Data["IdDocDetalle"];
            ret = Ok(Run("Picking_ConfirmarLecturaPickingDestino", token, "IdDocDetalle", detalle, "CodUbicLectura", Cod(2), "ArticuloBultoLectura", art, "LoteLectura", "",
                "CantidadLectura", 3m, "IdEmbalaje", "", "IdTrabajo", trabajo));
            // Dropping 3 at location 2 leaves 4 - 3 = 1 at location 1 and no next line, shown as
            // 0.
            Assert.Equal(0, ret.Data["IdDocDetalle"]);
            Assert.Equal(1m, Stock(art, 1));
            Assert.Equal(3m, Stock(art, 2));
            Ok(Run("Picking_FinalizarPicking", token, "IdDocDetalle", detalle));
            // Finishing the picking puts the job in state 3.
            Assert.Equal(3L, Convert.ToInt64(Db("SELECT IdEstado FROM Trabajos_Almacen WHERE IdTrabajoAlm = @p0", trabajo)));
        }

        [Fact]
        public void OrderPreparationPicksIntoThePickingPackage()
        {
            ConfToken token = Login();
            Ubicacion(1); Ubicacion(2);
            string a1 = Articulo("O1", 5, 1), a2 = Articulo("O2", 5, 2);
            // A preparation job for the order numbered _almacen, with movement type 1 and work
            // type 5. Its lines ask for 2 of the first item at location 1 and 1 of the second at
            // location 2.
            int trabajo = Convert.ToInt32(Db("INSERT INTO Trabajos_Almacen (IdTipoMov, IdTipoTrabajo, IdAlmacen, IdOrden) VALUES (1, 5, @p0, @p0) RETURNING IdTrabajoAlm", _almacen));
            Db("INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdArticulo, Cantidad, IdUbicacion) VALUES (@p0, @p1, 2, 1), (@p0, @p2, 1, 2)", trabajo, a1, a2);
            // The order has 1 pending job.
            Assert.Equal(1L, Convert.ToInt64(Ok(Run("Preparacion_SGA_PDA_dll_Preparacion_Total", token, "IdOrden", _almacen)).Data["Cuenta"]));
            var ret = Ok(Run("Preparacion_SGA_PDA_dll_Preparacion_Comenzar", token, "IdOrden", _almacen, "IdDocDetalle", 0));
            Assert.Equal(trabajo, ret.Data["IdTrabajo"]);
            object primero = ret.Data["IdDocDetalle"];
            // With package 0 and no packaging given, a picking package is set up for the job,
            // which the next line checks is not 0.
            Ok(Run("Preparacion_SGA_PDA_dll_trabajo_estabbultopicking", token, "IdTrabajo", trabajo, "IdBulto", 0, "CodEmbalaje", ""));
            Assert.NotEqual(0, Ok(Run("Preparacion_SGA_PDA_dll_VPDA_Bulto_Picking", token, "IdTrabajoAlm", trabajo)).Data["IdBulto"]);
            // Reading location 1 for the first line is accepted.
            Assert.Equal(1, Ok(Run("Preparacion_SGA_PDA_dll_trabajo_validalecturapicking", token, "IdDocDetalle", primero, "CodUbicacion", Cod(1))).Data["LecturaOK"]);
            // The next line after the first, the one at location 2 first (the location is sent as given).
            ret = Ok(Run("Preparacion_SGA_PDA_dll_siguientes_pickingsalida", token, "IdTrabajoAlm", trabajo, "IdDoc", primero, "IdDocSiguiente", 0, "CodigoUbic", Cod(2)));
            Assert.Equal(Cod(2), ret.Data["CodigoUbic"]);
            ret = Ok(Run("Preparacion_SGA_PDA_dll_trabajo_conflectpicking", token, "IdDocDetalle", primero, "CodUbicLectura", Cod(1), "CodBarrasLectura", "", "ArticuloBultoLectura", a1,
                "LoteLectura", "", "P1Lectura", "", "CantidadLectura", 2m, "IdBultoLiquidar", 0, "IdTrabajo", trabajo));
            // After 2 of the first item, the second line is still pending, so not all is picked.
            Assert.Equal(0, ret.Data["TodosRecogidos"]);
            ret = Ok(Run("Preparacion_SGA_PDA_dll_Preparacion_Continuar", token, "IdOrden", _almacen, "IdDocDetalle", primero, "IdTrabajo", trabajo));
            ret = Ok(Run("Preparacion_SGA_PDA_dll_trabajo_conflectpicking", token, "IdDocDetalle", ret.Data["IdDocDetalle"], "CodUbicLectura", Cod(2), "CodBarrasLectura", "",
                "ArticuloBultoLectura", a2, "LoteLectura", "", "P1Lectura", "", "CantidadLectura", 1m, "IdBultoLiquidar", 0, "IdTrabajo", trabajo));
            // Once the second line's 1 unit is picked, everything is picked.
            Assert.Equal(1, ret.Data["TodosRecogidos"]);
            // The job's picking package holds 2 + 1 = 3 units.
            Assert.Equal(3m, Convert.ToDecimal(Db("SELECT SUM(d.Cantidad) FROM Bultos_Detalle d JOIN Trabajos_Almacen t ON t.IdBultoPicking = d.IdBulto WHERE t.IdTrabajoAlm = @p0", trabajo)));
            // Location 1 keeps 5 - 2 = 3 of the first item.
            Assert.Equal(3m, Stock(a1, 1));
            Ok(Run("Preparacion_TrabajoPickingFinalizar", token, "IdDocDetalle", primero));
            // After finishing, the order has no pending job left.
            Assert.Equal(0L, Convert.ToInt64(Ok(Run("Preparacion_SGA_PDA_dll_Preparacion_Total", token, "IdOrden", _almacen)).Data["Cuenta"]));
        }

        [Fact]
        public void OriginLocationIsReadByItsCode()
        {
            ConfToken token = Login();
            Ubicacion(1);
            Assert.Equal("Ubicación leida : " + Cod(1) + "-Hueco 1", Ok(Run("Preparacion_LeerUbicacionOrigen", token, "Codigo", Cod(1))).Data["UbicLeida"]);
            // An unknown code fails, and the failure's message names the missing location.
            Assert.Contains("Ubicación no encontrada", Run("Preparacion_LeerUbicacionOrigen", token, "Codigo", "none" + _tag).LastException.Message);
        }

        [Fact]
        public void PickingTakesTheStockOfThePickedProperties()
        {
            ConfToken token = Login();
            Ubicacion(1);
            string art = Articulo("P");
            // The only stock of the item is 10 units with property P2 ROJO at location 1, and the
            // job line asks for 4 of ROJO.
            Db("INSERT INTO Articulos_Stock_Ubicaciones (IdAlmacen, IdUbicacion, IdArticulo, P2, Stock) VALUES (@p0, 1, @p1, 'ROJO', 10)", _almacen, art);
            int trabajo = Convert.ToInt32(Db("INSERT INTO Trabajos_Almacen (IdTipoMov, IdTipoTrabajo, IdAlmacen, IdOrden) VALUES (1, 5, @p0, @p0) RETURNING IdTrabajoAlm", _almacen));
            object detalle = Db("INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdArticulo, P2, Cantidad, IdUbicacion) VALUES (@p0, @p1, 'ROJO', 4, 1) RETURNING IdDoc", trabajo, art);
            Ok(Run("Preparacion_SGA_PDA_dll_trabajo_estabbultopicking", token, "IdTrabajo", trabajo, "IdBulto", 0, "CodEmbalaje", ""));
            Ok(Run("Preparacion_SGA_PDA_dll_trabajo_conflectpicking", token, "IdDocDetalle", detalle, "CodUbicLectura", Cod(1), "CodBarrasLectura", "", "ArticuloBultoLectura", art,
                "LoteLectura", "", "P1Lectura", "", "CantidadLectura", 4m, "IdBultoLiquidar", 0, "IdTrabajo", trabajo));
            // One ROJO row at 10 - 4 = 6 is the only row of the item in the warehouse: no other
            // row was made or touched. MySQL's GROUP_CONCAT joins the rows.
            Assert.Equal("ROJO:6.0000", Db("SELECT GROUP_CONCAT(CONCAT(P2, ':', Stock)) FROM Articulos_Stock_Ubicaciones WHERE IdAlmacen = @p0 AND IdArticulo = @p1", _almacen, art));
        }

        [Fact]
        public void ShippingLoadsThePackagesOfTheConsignee()
        {
            ConfToken token = Login();
            Ubicacion(1); Ubicacion(9);
            string art = Articulo("E");
            int b1 = Convert.ToInt32(Ok(Run("Bulto_Generar", token, "IdBulto", 0, "CodigoBulto", "", "IdUbicacion", 1, "IdArticulo", art, "IdEmbalaje", "", "Lote", "", "Cantidad", 1, "P1", "", "P2", "")).Data["IdBulto"]);
            int b2 = Convert.ToInt32(Ok(Run("Bulto_Generar", token, "IdBulto", 0, "CodigoBulto", "", "IdUbicacion", 1, "IdArticulo", art, "IdEmbalaje", "", "Lote", "", "Cantidad", 1, "P1", "", "P2", "")).Data["IdBulto"]);
            // A shipping job of type 6 whose two lines, one per package, share the expedition
            // _almacen and consignee 4.
            int trabajo = Convert.ToInt32(Db("INSERT INTO Trabajos_Almacen (IdTipoMov, IdTipoTrabajo, IdAlmacen, IdOrden) VALUES (1, 6, @p0, @p0) RETURNING IdTrabajoAlm", _almacen));
            Db("INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdBulto, IdUbicacion, IdExpedicion, IdDestinatario) VALUES (@p0, @p1, 1, @p3, 4), (@p0, @p2, 1, @p3, 4)", trabajo, b1, b2, _almacen);
            var ret = Ok(Run("Expedicion_ProximoDetalle", token, "IdOrden", _almacen, "IdTrabajo", 0, "IdDocDetalle", 0));
            // A package made without a code is coded "B" + its id.
            Assert.Equal("B" + b1, ret.Data["CodBulto"]);
            // Marks the first line as loaded directly in the database.
            Db("UPDATE Trabajos_Almacen_Detalle SET IdEstado = 1 WHERE IdDoc = @p0", ret.Data["IdDocDetalle"]);
            ret = Ok(Run("Expedicion_Finalizar", token, "IdTrabajo", trabajo, "CodUbicDestino", Cod(9), "IdExpedicion", _almacen, "IdDestinatario", 4));
            // Finishing at location 9 leaves 1 package pending, the second, and puts the first
            // package in state 3.
            Assert.Equal(1L, Convert.ToInt64(ret.Data["BultosPendientes"]));
            Assert.Equal(3L, Convert.ToInt64(Db("SELECT IdEstado FROM Bultos WHERE IdBulto = @p0", b1)));
        }

        [Fact]
        public void IncidentIsPrefilledAndRecorded()
        {
            ConfToken token = Login();
            Ubicacion(1);
            string art = Articulo("N");
            // The package is given the code "X" + tag, which the incident must carry.
            int bulto = Convert.ToInt32(Ok(Run("Bulto_Generar", token, "IdBulto", 0, "CodigoBulto", "X" + _tag, "IdUbicacion", 1, "IdArticulo", art, "IdEmbalaje", "", "Lote", "", "Cantidad", 1, "P1", "", "P2", "")).Data["IdBulto"]);
            // Prefilling from the package gives its location and package codes.
            var ret = Ok(Run("Incidencia_Rellenar", token, "IdBulto", bulto, "IdTrabajo", 0, "IdDocDetalle", 0, "IdOrdenCarga", 0));
            Assert.Equal(Cod(1), ret.Data["CodigoUbicacion"]);
            ret = Ok(Run("Incidencia_Generar", token, "CodUbicacion", ret.Data["CodigoUbicacion"], "CodBulto", ret.Data["CodigoBulto"], "TipoIncidencia", 2, "TipoTarea", 1,
                "Fecha", DateTime.Today, "Hora", "10:30", "Observaciones", "roto", "Detalles", "caja"));
            Assert.Equal("X" + _tag, Db("SELECT CodBulto FROM Incidencias WHERE IdIncidencia = @p0 AND IdAlmacen = @p1", ret.Data["IdIncidencia"], _almacen));
            // Empty codes and incident type 0 make the process fail.
            Assert.False(Run("Incidencia_Generar", token, "CodUbicacion", "", "CodBulto", "", "TipoIncidencia", 0, "TipoTarea", 1, "Fecha", DateTime.Today, "Hora", "", "Observaciones", "", "Detalles", "").Success);
        }

        [Fact]
        public void UtilitiesBindFindAndMark()
        {
            ConfToken token = Login();
            Ubicacion(1);
            string art = Articulo("U", 2, 1);
            // Binds employee 41 to terminal _almacen, which Dispose deletes.
            Ok(Run("Utilidades_AsociarTerminalEmpleado", token, "IdEmpleado", 41, "IdTerminal", _almacen));
            Assert.Equal(41, Db("SELECT IdEmpleado FROM Terminales_Empleados WHERE IdTerminal = @p0", _almacen));
            // The item is found by its barcode, "84" + id.
            Assert.Equal(art, Ok(Run("Utilidades_BuscaArticulo", token, "CampoBusqueda", "84" + art)).Data["IdArticulo"]);
            Assert.False(Run("Utilidades_BuscaArticulo", token, "CampoBusqueda", "none" + _tag).Success);
            Ok(Run("Utilidades_RellenaTablaTemporalPropiedadesUbicacion", token, "IdAlmacen", _almacen, "IdUbicacion", "1"));
            // The temporary table gets the location's 2 units under the key "UBI:" + warehouse +
            // ":1".
            Assert.Equal(2m, Convert.ToDecimal(Db("SELECT Stock FROM Temp_Propiedades WHERE Clave = @p0", "UBI:" + _almacen + ":1")));
            int aviso = Convert.ToInt32(Db("INSERT INTO Avisos (Texto) VALUES (@p0) RETURNING IdAviso", _tag));
            Ok(Run("Utilidades_MarcarAvisoLeido", token, "IdAviso", aviso));
            // The query helper counts the notice's one row by its id, and the notice is now marked
            // read.
            Assert.Equal(1L, Convert.ToInt64(Ok(Run("Utilidades_CuentaRegistrosConsulta", token, "Campo", "IdAviso", "Tabla", "Avisos", "CampoWhere", "IdAviso", "Valor", aviso.ToString())).Data["count"]));
            Assert.Equal(true, Convert.ToBoolean(Db("SELECT Leido FROM Avisos WHERE IdAviso = @p0", aviso)));
        }
    }
}
