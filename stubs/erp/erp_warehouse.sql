-- Stand-in for the ERP warehouse (SGA) database that 016's PDA processes call: the ERP's tables, views, functions and
-- stored procedures that the processes read, in plain MariaDB, each procedure doing the plain work from its inputs on
-- these tables. The real one is another program's SQL Server database; this one lives in the database `backend`
-- (connection DataConnectionString) and is loaded by database/setup.sh after database/*.sql; it can be loaded again.
-- Procedures run through 009's DataManager take OUT RETURN_VALUE int first (1 = success) and their other parameters
-- by the names of the processes' BaseCollection keys; an error is a SIGNAL with its message. The ERP session of the
-- handheld (pSGA_PDA_Sesion) hands back the SQL that the data layer runs on each connection it opens: it sets
-- @IdDocSesion (through erp_EstableceSesion), from which the procedures read the terminal, employee, machine and warehouse of the session.
-- The processes' own SQL names the scalar function dbo.fundameIdDocsesion(), which lives in the database `dbo`.

CREATE TABLE IF NOT EXISTS Sesiones_PDA (
  IdDocSesion int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IdAplicacion varchar(100) NOT NULL, IdEmpleado int NOT NULL, IdDelegacion int NOT NULL, IdTerminal int NOT NULL,
  IdMaquina varchar(50) NULL, IdAlmacen int NOT NULL, Abierta tinyint(1) NOT NULL DEFAULT 1,
  FechaInicio datetime NOT NULL DEFAULT CURRENT_TIMESTAMP, FechaFin datetime NULL);
CREATE TABLE IF NOT EXISTS Terminales_Empleados (IdTerminal int NOT NULL PRIMARY KEY, IdEmpleado int NOT NULL);
CREATE TABLE IF NOT EXISTS Almacenes_Empleados (IdEmpleado int NOT NULL, IdAlmacen int NOT NULL, PRIMARY KEY (IdEmpleado, IdAlmacen));
-- Items; machines (carts, forklifts) are items too, with their type and subtype in Articulos_Maquinas.
CREATE TABLE IF NOT EXISTS Articulos (
  IdArticulo varchar(50) NOT NULL PRIMARY KEY, Descrip varchar(255) NOT NULL DEFAULT '', CodBarras varchar(50) NULL,
  IdEmbalaje varchar(50) NULL, Lotes tinyint(1) NOT NULL DEFAULT 0, IdDefProd varchar(50) NULL);
CREATE TABLE IF NOT EXISTS Articulos_Maquinas (IdArticulo varchar(50) NOT NULL PRIMARY KEY, IdTipoMaquina int NOT NULL, IdSubtipoMaq int NULL);
CREATE TABLE IF NOT EXISTS DefinicionProd (IdDefProd varchar(50) NOT NULL PRIMARY KEY, LoteInterno varchar(50) NULL);
-- Units of an item: Factor units of stock make one TipoCantidad.
CREATE TABLE IF NOT EXISTS Articulos_Unidades (
  IdArticulo varchar(50) NOT NULL, TipoCantidad varchar(20) NOT NULL, Factor decimal(18,4) NOT NULL DEFAULT 1,
  EsUnidadStock tinyint(1) NOT NULL DEFAULT 0, Nivel int NOT NULL DEFAULT 0, PRIMARY KEY (IdArticulo, TipoCantidad));
CREATE TABLE IF NOT EXISTS Embalajes (IdEmbalaje varchar(50) NOT NULL PRIMARY KEY, Descrip varchar(255) NOT NULL DEFAULT '');
CREATE TABLE IF NOT EXISTS Almacen_Ubicaciones (
  IdAlmacen int NOT NULL, IdUbicacion int NOT NULL, Codigo varchar(50) NOT NULL, Descrip varchar(255) NOT NULL DEFAULT '',
  PRIMARY KEY (IdAlmacen, IdUbicacion), UNIQUE KEY (IdAlmacen, Codigo));
-- Stock by warehouse, location, item, lot and the properties P1, P2 ('' when none).
CREATE TABLE IF NOT EXISTS Articulos_Stock_Ubicaciones (
  IdAlmacen int NOT NULL, IdUbicacion int NOT NULL, IdArticulo varchar(50) NOT NULL, NumLote varchar(50) NOT NULL DEFAULT '',
  P1 varchar(50) NOT NULL DEFAULT '', P2 varchar(50) NOT NULL DEFAULT '', Stock decimal(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (IdAlmacen, IdUbicacion, IdArticulo, NumLote, P1, P2));
-- Packages (IdEstado 1 in preparation, 2 stored, 3 shipped) and their contents.
CREATE TABLE IF NOT EXISTS Bultos (
  IdBulto int NOT NULL AUTO_INCREMENT PRIMARY KEY, CodBulto varchar(50) NOT NULL, codbarras1 varchar(50) AS (CodBulto) VIRTUAL,
  IdAlmacen int NOT NULL, IdUbicacion int NULL, IdEmbalaje varchar(50) NULL, IdEstado int NOT NULL DEFAULT 2, KEY (CodBulto));
CREATE TABLE IF NOT EXISTS Bultos_Detalle (
  IdDetalle int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdBulto int NOT NULL, IdArticulo varchar(50) NOT NULL,
  NumLote varchar(50) NULL, P1 varchar(50) NULL, P2 varchar(50) NULL, Cantidad decimal(18,4) NOT NULL DEFAULT 0, KEY (IdBulto));
-- Warehouse jobs. IdTipoTrabajo: 1 picking, 2 put-away, 3 transfer, 4 stock count, 5 load-order preparation,
-- 6 shipping; IdTipoMov: 0 in, 1 out, 2 internal; IdEstado (jobs and lines): 0 pending, 1 read, 2 in progress, 3 done.
CREATE TABLE IF NOT EXISTS Trabajos_Almacen (
  IdTrabajoAlm int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdTipoMov int NOT NULL DEFAULT 2, IdTipoTrabajo int NOT NULL,
  IdEstado int NOT NULL DEFAULT 0, IdMaquina varchar(50) NULL, IdEmpleado int NULL, IdAlmacen int NOT NULL,
  IdOrden int NULL, IdTrabajoPadre int NULL, IdBultoPicking int NULL, Fecha datetime NOT NULL DEFAULT CURRENT_TIMESTAMP);
CREATE TABLE IF NOT EXISTS Trabajos_Almacen_Detalle (
  IdDoc int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdTrabajoAlm int NOT NULL, Orden int NOT NULL DEFAULT 0, IdBulto int NULL,
  IdArticulo varchar(50) NULL, NumLote varchar(50) NULL, P1 varchar(50) NULL, P2 varchar(50) NULL,
  Cantidad decimal(18,4) NOT NULL DEFAULT 0, CantidadLeida decimal(18,4) NOT NULL DEFAULT 0, IdUbicacion int NULL,
  IdAlmacenDestino int NULL, IdUbicacionDestino int NULL, IdEstado int NOT NULL DEFAULT 0,
  IdExpedicion int NULL, IdDestinatario int NULL, KEY (IdTrabajoAlm));
-- The reads of a stock count line.
CREATE TABLE IF NOT EXISTS Trabajos_Almacen_Lecturas (
  IdDocLectura int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdDoc int NOT NULL, IdBulto int NULL, IdArticulo varchar(50) NOT NULL,
  NumLote varchar(50) NOT NULL DEFAULT '', P1 varchar(50) NOT NULL DEFAULT '', P2 varchar(50) NOT NULL DEFAULT '',
  Cantidad decimal(18,4) NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS Avisos (IdAviso int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdEmpleado int NULL, Texto varchar(1000) NOT NULL DEFAULT '', Leido tinyint(1) NOT NULL DEFAULT 0);
-- The contents read on a terminal to move from a source package (consolidation).
CREATE TABLE IF NOT EXISTS Terminal_Consolidar_Bultos (
  IdDetalle int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdTerminal int NOT NULL, IdBultoOrigen int NOT NULL,
  IdArticulo varchar(50) NOT NULL, NumLote varchar(50) NULL, P1 varchar(50) NULL, P2 varchar(50) NULL, Cantidad decimal(18,4) NOT NULL);
-- The goods-receipt wizard and what it generates.
CREATE TABLE IF NOT EXISTS TempAsis_PDA_Recepcion_Cabecera (
  IdAsistente int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdProveedor varchar(50) NOT NULL, NumAlbProv varchar(50) NULL,
  FechaAlb datetime NULL, IdUbicacionRecepcion int NULL, GenerarOrdenRecep tinyint(1) NOT NULL DEFAULT 0,
  Actualizar_Albaranes tinyint(1) NOT NULL DEFAULT 0, IdOrdenRecepcion int NULL, IdAlmacen int NOT NULL);
CREATE TABLE IF NOT EXISTS TempAsis_Pda_Recepcion_DocsRecep (
  IdAsistente int NOT NULL, Objeto varchar(50) NOT NULL, IdDocObjeto int NOT NULL, Seleccionado tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (IdAsistente, Objeto, IdDocObjeto));
CREATE TABLE IF NOT EXISTS TempAsis_PDA_Recepcion_Lineas (
  IdLinea int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdAsistente int NOT NULL, IdArticulo varchar(50) NOT NULL,
  Cantidad decimal(18,4) NOT NULL, Cajas int NOT NULL DEFAULT 1, NumLoteProv varchar(50) NULL, P1 varchar(50) NULL, P2 varchar(50) NULL);
CREATE TABLE IF NOT EXISTS Pedidos_Compra (IdPedido int NOT NULL PRIMARY KEY, IdProveedor varchar(50) NOT NULL, IdAlmacen int NOT NULL, Pendiente tinyint(1) NOT NULL DEFAULT 1);
CREATE TABLE IF NOT EXISTS Albaranes_Compra (
  IdAlbaran int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdProveedor varchar(50) NOT NULL, NumAlbProv varchar(50) NULL,
  FechaAlb datetime NULL, IdAlmacen int NOT NULL);
CREATE TABLE IF NOT EXISTS Albaranes_Compra_Lineas (
  IdAlbaran int NOT NULL, IdLinea int NOT NULL, IdArticulo varchar(50) NOT NULL, Cantidad decimal(18,4) NOT NULL,
  NumLote varchar(50) NULL, P1 varchar(50) NULL, P2 varchar(50) NULL, IdBulto int NULL, PRIMARY KEY (IdAlbaran, IdLinea));
CREATE TABLE IF NOT EXISTS Incidencias (
  IdIncidencia int NOT NULL AUTO_INCREMENT PRIMARY KEY, IdAlmacen int NULL, IdMaquina varchar(50) NULL, CodUbicacion varchar(50) NULL,
  CodBulto varchar(50) NULL, TipoIncidencia int NOT NULL, TipoTarea int NOT NULL, Fecha datetime NULL, Hora varchar(10) NULL,
  Observaciones varchar(1000) NULL, Detalle varchar(1000) NULL);
CREATE TABLE IF NOT EXISTS PropiedadesStock (IdPropiedad varchar(10) NOT NULL PRIMARY KEY, Descrip varchar(100) NOT NULL);
CREATE TABLE IF NOT EXISTS PropiedadesStock_Valores (IdPropiedad varchar(10) NOT NULL, Valor varchar(50) NOT NULL, Descrip varchar(255) NOT NULL, PRIMARY KEY (IdPropiedad, Valor));
CREATE TABLE IF NOT EXISTS Lornevan_Configuracion (Parametro varchar(100) NOT NULL PRIMARY KEY, Valor varchar(255) NULL);
-- The stock properties that the lookup lists of the handheld show, by list (Clave).
CREATE TABLE IF NOT EXISTS Temp_Propiedades (
  Clave varchar(100) NOT NULL, IdArticulo varchar(50) NOT NULL, NumLote varchar(50) NOT NULL DEFAULT '',
  P1 varchar(50) NOT NULL DEFAULT '', P2 varchar(50) NOT NULL DEFAULT '', Stock decimal(18,4) NOT NULL DEFAULT 0, KEY (Clave));

-- The jobs of a load order still open; the package being filled by a preparation job; the packages still to ship
-- to a consignee of a shipment, by machine.
CREATE OR REPLACE VIEW VPDA_OrdenesCarga_Trabajos AS
  SELECT t.IdOrden, t.IdTrabajoAlm, t.IdEstado, t.IdMaquina FROM Trabajos_Almacen t WHERE t.IdOrden IS NOT NULL AND t.IdEstado < 3;
CREATE OR REPLACE VIEW VPDA_Bulto_Picking AS
  SELECT t.IdTrabajoAlm, b.IdBulto, b.CodBulto, b.IdEmbalaje, COALESCE(e.Descrip, '') AS DescripEmbalaje
  FROM Trabajos_Almacen t JOIN Bultos b ON b.IdBulto = t.IdBultoPicking LEFT JOIN Embalajes e ON e.IdEmbalaje = b.IdEmbalaje;
CREATE OR REPLACE VIEW VPDA_Ordenes_Carga_Expediciones_Destinatarios AS
  SELECT d.IdExpedicion, d.IdDestinatario, COALESCE(t.IdMaquina, '') AS IdMaquina, SUM(d.IdEstado < 3) AS BultosPendientes
  FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
  WHERE d.IdExpedicion IS NOT NULL GROUP BY d.IdExpedicion, d.IdDestinatario, t.IdMaquina;

CREATE DATABASE IF NOT EXISTS dbo;
GRANT EXECUTE ON dbo.* TO 'backend'@'localhost';
GRANT EXECUTE ON dbo.* TO 'backend'@'127.0.0.1';

DELIMITER //

-- The ERP session document of this connection (set by the SQL that pSGA_PDA_Sesion hands back).
CREATE OR REPLACE FUNCTION dbo.fundameIdDocsesion() RETURNS int NOT DETERMINISTIC NO SQL
BEGIN
  RETURN CAST(@IdDocSesion AS int);
END //

-- Sets the ERP session of this connection (a procedure, since the connector takes @names in its commands for parameters).
CREATE OR REPLACE PROCEDURE erp_EstableceSesion(IdDocSesion int)
BEGIN
  SET @IdDocSesion = IdDocSesion;
END //

-- The open session of this connection; an error when there is none.
CREATE OR REPLACE PROCEDURE erp_SesionActual(OUT IdTerminal int, OUT IdEmpleado int, OUT IdAlmacen int, OUT IdMaquina varchar(50))
BEGIN
  SET IdTerminal = (SELECT s.IdTerminal FROM Sesiones_PDA s WHERE s.IdDocSesion = @IdDocSesion AND s.Abierta = 1);
  IF IdTerminal IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'No hay una sesión PDA abierta'; END IF;
  SELECT s.IdEmpleado, s.IdAlmacen, s.IdMaquina INTO IdEmpleado, IdAlmacen, IdMaquina FROM Sesiones_PDA s WHERE s.IdDocSesion = @IdDocSesion;
END //

-- The location of a warehouse with the code Codigo; an error when there is none.
CREATE OR REPLACE FUNCTION erp_Ubicacion(IdAlmacen int, Codigo varchar(50)) RETURNS int READS SQL DATA
BEGIN
  DECLARE r int DEFAULT (SELECT u.IdUbicacion FROM Almacen_Ubicaciones u WHERE u.IdAlmacen = IdAlmacen AND u.Codigo = Codigo);
  IF r IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Ubicación no encontrada'; END IF;
  RETURN r;
END //

-- Adds Cantidad (negative: takes it) to the stock of an item at a location.
CREATE OR REPLACE PROCEDURE erp_MueveStock(IdAlmacen int, IdUbicacion int, IdArticulo varchar(50), NumLote varchar(50), P1 varchar(50), P2 varchar(50), Cantidad decimal(18,4))
BEGIN
  INSERT INTO Articulos_Stock_Ubicaciones (IdAlmacen, IdUbicacion, IdArticulo, NumLote, P1, P2, Stock)
  VALUES (IdAlmacen, IdUbicacion, IdArticulo, COALESCE(NumLote, ''), COALESCE(P1, ''), COALESCE(P2, ''), Cantidad)
  ON DUPLICATE KEY UPDATE Stock = Articulos_Stock_Ubicaciones.Stock + VALUES(Stock);
END //

-- Moves a package and its stock to another location.
CREATE OR REPLACE PROCEDURE erp_MueveBulto(IdBulto int, IdUbicacionDestino int)
BEGIN
  DECLARE a int; DECLARE u int;
  SELECT b.IdAlmacen, b.IdUbicacion INTO a, u FROM Bultos b WHERE b.IdBulto = IdBulto;
  INSERT INTO Articulos_Stock_Ubicaciones (IdAlmacen, IdUbicacion, IdArticulo, NumLote, P1, P2, Stock)
  SELECT a, x.IdUbicacion, d.IdArticulo, COALESCE(d.NumLote, ''), COALESCE(d.P1, ''), COALESCE(d.P2, ''), x.Signo * d.Cantidad
  FROM Bultos_Detalle d JOIN (SELECT u AS IdUbicacion, -1 AS Signo UNION ALL SELECT IdUbicacionDestino, 1) x
  WHERE d.IdBulto = IdBulto AND x.IdUbicacion IS NOT NULL
  ON DUPLICATE KEY UPDATE Stock = Articulos_Stock_Ubicaciones.Stock + VALUES(Stock);
  UPDATE Bultos b SET b.IdUbicacion = IdUbicacionDestino WHERE b.IdBulto = IdBulto;
END //

-- Drops the packages of the job's lines in state Desde..2 (1: read lines; 0: all open lines) at location u, their stock
-- moving there, and ends those lines; Expedir marks the packages shipped.
CREATE OR REPLACE PROCEDURE erp_DejaBultos(IdTrabajo int, Desde int, IdAlmacen int, u int, Expedir int)
BEGIN
  DECLARE b int; DECLARE done int DEFAULT 0;
  DECLARE c CURSOR FOR SELECT d.IdBulto FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado BETWEEN Desde AND 2 AND d.IdBulto IS NOT NULL;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  OPEN c;
  l: LOOP
    FETCH c INTO b; IF done THEN LEAVE l; END IF;
    CALL erp_MueveBulto(b, u);
    IF Expedir THEN UPDATE Bultos x SET x.IdEstado = 3 WHERE x.IdBulto = b; END IF;
  END LOOP;
  CLOSE c;
  UPDATE Trabajos_Almacen_Detalle d SET d.IdEstado = 3, d.IdAlmacenDestino = IdAlmacen, d.IdUbicacionDestino = u
  WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado BETWEEN Desde AND 2;
END //

-- ===== Session =====
-- Opens the session of the employee's terminal and hands back the SQL that sets it on each connection.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Sesion(OUT RETURN_VALUE int, IN IdAplicacion varchar(100), IN IdEmpleado int, IN IdDelegacion int,
                                            IN IdTerminal int, IN IdMaquina varchar(50), IN IdAlmacen int)
BEGIN
  UPDATE Sesiones_PDA s SET s.Abierta = 0, s.FechaFin = NOW()
  WHERE s.Abierta = 1 AND s.IdAplicacion = IdAplicacion AND (s.IdTerminal = IdTerminal OR s.IdEmpleado = IdEmpleado);
  INSERT INTO Sesiones_PDA (IdAplicacion, IdEmpleado, IdDelegacion, IdTerminal, IdMaquina, IdAlmacen)
  VALUES (IdAplicacion, IdEmpleado, IdDelegacion, IdTerminal, IdMaquina, IdAlmacen);
  SET @IdDocSesion = LAST_INSERT_ID();
  SELECT CONCAT('CALL erp_EstableceSesion(', @IdDocSesion, ')') AS SQLInstruction;
  SET RETURN_VALUE = 1;
END //

-- Closes the employee's open sessions of the application; hands back the SQL that clears the session.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Sesion_LogOut(OUT RETURN_VALUE int, IN IdAplicacion varchar(100), IN IdEmpleado int, IN IdDelegacion int)
BEGIN
  UPDATE Sesiones_PDA s SET s.Abierta = 0, s.FechaFin = NOW()
  WHERE s.Abierta = 1 AND s.IdAplicacion = IdAplicacion AND s.IdEmpleado = IdEmpleado AND s.IdDelegacion = IdDelegacion;
  SET @IdDocSesion = NULL;
  SELECT 'CALL erp_EstableceSesion(NULL)' AS SQLInstruction;
  SET RETURN_VALUE = 1;
END //

-- Mensaje is empty when IdDocSesion is the open session of that application, employee, terminal, machine and warehouse.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Sesion_Check(OUT RETURN_VALUE int, IN IdDocSesion int, IN IdAplicacion varchar(100), IN IdEmpleado int,
                                                  IN IdTerminal int, IN IdMaquina varchar(50), IN IdAlmacen int, OUT Mensaje varchar(255))
BEGIN
  SET Mensaje = IF(EXISTS (SELECT 1 FROM Sesiones_PDA s WHERE s.IdDocSesion = IdDocSesion AND s.Abierta = 1 AND s.IdAplicacion = IdAplicacion
                           AND s.IdEmpleado = IdEmpleado AND s.IdTerminal = IdTerminal AND s.IdMaquina <=> IdMaquina AND s.IdAlmacen = IdAlmacen),
                   '', 'La sesión de ERP ha caducado. Vuelva a loguearse.');
  SET RETURN_VALUE = 1;
END //

-- ===== Utilities =====
CREATE OR REPLACE PROCEDURE pSGA_PDA_Asocia_Terminal_Empleado(OUT RETURN_VALUE int, IN IdEmpleado int, IN IdTerminal int)
BEGIN
  INSERT INTO Terminales_Empleados (IdTerminal, IdEmpleado) VALUES (IdTerminal, IdEmpleado)
  ON DUPLICATE KEY UPDATE IdEmpleado = VALUES(IdEmpleado);
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Asocia_Almacen_Empleado(OUT RETURN_VALUE int, IN IdEmpleado int, IN IdAlmacen int)
BEGIN
  INSERT IGNORE INTO Almacenes_Empleados (IdEmpleado, IdAlmacen) VALUES (IdEmpleado, IdAlmacen);
  SET RETURN_VALUE = 1;
END //

-- The item whose code or barcode is CodBusqueda.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Articulo_Buscar(OUT RETURN_VALUE int, IN CodBusqueda varchar(50), OUT IdArticulo varchar(50), OUT Descrip varchar(255))
BEGIN
  SET IdArticulo = (SELECT a.IdArticulo FROM Articulos a WHERE a.IdArticulo = CodBusqueda OR a.CodBarras = CodBusqueda ORDER BY a.IdArticulo = CodBusqueda DESC LIMIT 1);
  IF IdArticulo IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Artículo no encontrado'; END IF;
  SET Descrip = (SELECT a.Descrip FROM Articulos a WHERE a.IdArticulo = IdArticulo);
  SET RETURN_VALUE = 1;
END //

-- The item of a barcode (or IdArticulo when no barcode), with its description, packaging and property descriptions.
CREATE OR REPLACE PROCEDURE PDA_Articulo_BuscarPorCodigoBarrasPropiedades(OUT RETURN_VALUE int, IN CodBarras varchar(50), INOUT IdArticulo varchar(50),
    OUT DescripArticulo varchar(255), INOUT P1 varchar(50), OUT DescripP1 varchar(255), OUT IdEmbalaje varchar(50), OUT DescripEmbalaje varchar(255),
    INOUT P2 varchar(50), OUT DescripP2 varchar(255))
BEGIN
  SET IdArticulo = (SELECT a.IdArticulo FROM Articulos a WHERE (a.CodBarras = CodBarras AND CodBarras <> '') OR a.IdArticulo = IdArticulo
                    ORDER BY a.CodBarras <=> CodBarras DESC LIMIT 1);
  IF IdArticulo IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Artículo no encontrado'; END IF;
  SELECT a.Descrip, COALESCE(a.IdEmbalaje, ''), COALESCE(e.Descrip, '') INTO DescripArticulo, IdEmbalaje, DescripEmbalaje
  FROM Articulos a LEFT JOIN Embalajes e ON e.IdEmbalaje = a.IdEmbalaje WHERE a.IdArticulo = IdArticulo;
  SET P1 = COALESCE(P1, ''), P2 = COALESCE(P2, '');
  SET DescripP1 = COALESCE((SELECT v.Descrip FROM PropiedadesStock_Valores v WHERE v.IdPropiedad = 'P1' AND v.Valor = P1), '');
  SET DescripP2 = COALESCE((SELECT v.Descrip FROM PropiedadesStock_Valores v WHERE v.IdPropiedad = 'P2' AND v.Valor = P2), '');
  SET RETURN_VALUE = 1;
END //

-- Fills the lookup list Clave with the stock (lot, P1, P2) of an item, of a location or of a job's lines.
CREATE OR REPLACE PROCEDURE erp_RellenaTempProp(Clave varchar(100), IdAlmacen int, IdUbicacion int, IdArticulo varchar(50), IdTrabajo int)
BEGIN
  DELETE FROM Temp_Propiedades WHERE Temp_Propiedades.Clave = Clave;
  INSERT INTO Temp_Propiedades (Clave, IdArticulo, NumLote, P1, P2, Stock)
  SELECT Clave, s.IdArticulo, s.NumLote, s.P1, s.P2, SUM(s.Stock) FROM Articulos_Stock_Ubicaciones s
  WHERE s.Stock > 0 AND (IdAlmacen IS NULL OR s.IdAlmacen = IdAlmacen) AND (IdUbicacion IS NULL OR s.IdUbicacion = IdUbicacion)
    AND (IdArticulo IS NULL OR s.IdArticulo = IdArticulo)
    AND (IdTrabajo IS NULL OR EXISTS (SELECT 1 FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdArticulo = s.IdArticulo))
  GROUP BY s.IdArticulo, s.NumLote, s.P1, s.P2;
END //

CREATE OR REPLACE PROCEDURE PDA_RellenaTablaTemporalPropiedades(OUT RETURN_VALUE int, IN IdArticulo varchar(50))
BEGIN
  CALL erp_RellenaTempProp(CONCAT('ART:', IdArticulo), NULL, NULL, IdArticulo, NULL);
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Ubicacion_RellenaTablaTempProp(OUT RETURN_VALUE int, IN IdAlmacen int, IN IdUbicacion int)
BEGIN
  CALL erp_RellenaTempProp(CONCAT('UBI:', IdAlmacen, ':', IdUbicacion), IdAlmacen, IdUbicacion, NULL, NULL);
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Trabajo_RellenaTablaTempProp(OUT RETURN_VALUE int, IN IdTrabajo int)
BEGIN
  CALL erp_RellenaTempProp(CONCAT('TRA:', IdTrabajo), (SELECT t.IdAlmacen FROM Trabajos_Almacen t WHERE t.IdTrabajoAlm = IdTrabajo), NULL, NULL, IdTrabajo);
  SET RETURN_VALUE = 1;
END //

-- The properties already received in the wizard's lines.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Recepcion_RellenaTablaTempProp(OUT RETURN_VALUE int, IN IdAsistente int)
BEGIN
  DELETE FROM Temp_Propiedades WHERE Temp_Propiedades.Clave = CONCAT('ASI:', IdAsistente);
  INSERT INTO Temp_Propiedades (Clave, IdArticulo, NumLote, P1, P2, Stock)
  SELECT CONCAT('ASI:', IdAsistente), l.IdArticulo, COALESCE(l.NumLoteProv, ''), COALESCE(l.P1, ''), COALESCE(l.P2, ''), SUM(l.Cantidad)
  FROM TempAsis_PDA_Recepcion_Lineas l WHERE l.IdAsistente = IdAsistente
  GROUP BY l.IdArticulo, COALESCE(l.NumLoteProv, ''), COALESCE(l.P1, ''), COALESCE(l.P2, '');
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Valida_RellenaTablaTempProp(OUT RETURN_VALUE int, IN IdArticulo varchar(50), IN IdEmpleado int)
BEGIN
  CALL erp_RellenaTempProp(CONCAT('EMP:', IdEmpleado), NULL, NULL, IdArticulo, NULL);
  SET RETURN_VALUE = 1;
END //

-- ===== Packages =====
CREATE OR REPLACE PROCEDURE pSGA_PDA_LeerBultoDestino(OUT RETURN_VALUE int, IN CodBarrasUbic varchar(50), OUT DescUbicResult varchar(255))
BEGIN
  DECLARE a int; DECLARE e int; DECLARE m varchar(50);
  CALL erp_SesionActual(@t, e, a, m);
  SET DescUbicResult = (SELECT u.Descrip FROM Almacen_Ubicaciones u WHERE u.IdAlmacen = a AND u.Codigo = CodBarrasUbic);
  IF DescUbicResult IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Ubicación no encontrada'; END IF;
  SET RETURN_VALUE = 1;
END //

-- The location read by the raw call of Preparacion.LeerUbicacionOrigen, whose own connection carries no session: found by
-- its code alone; an error when there is none.
CREATE OR REPLACE PROCEDURE pSGA_PDA_LeerUbicacionOrigen(IN CodBarrasUbic varchar(50), OUT DescUbicResult varchar(255), OUT Result int)
BEGIN
  SET DescUbicResult = (SELECT u.Descrip FROM Almacen_Ubicaciones u WHERE u.Codigo = CodBarrasUbic LIMIT 1);
  IF DescUbicResult IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Ubicación no encontrada'; END IF;
  SET Result = 1;
END //

-- Creates a package (code CodigoBulto, or B + its id) at a location with one item and puts it in stock there.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Bulto_Generar(OUT RETURN_VALUE int, INOUT IdBulto int, INOUT CodigoBulto varchar(50), IN IdAlmacen int,
    IN IdUbicacion int, IN IdArticulo varchar(50), IN IdEmbalaje varchar(50), IN Lote varchar(50), IN Cantidad decimal(18,4), IN P1 varchar(50), IN P2 varchar(50))
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Articulos a WHERE a.IdArticulo = IdArticulo) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Artículo no encontrado'; END IF;
  IF NOT EXISTS (SELECT 1 FROM Almacen_Ubicaciones u WHERE u.IdAlmacen = IdAlmacen AND u.IdUbicacion = IdUbicacion) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Ubicación no encontrada'; END IF;
  IF Cantidad <= 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Cantidad no válida'; END IF;
  INSERT INTO Bultos (CodBulto, IdAlmacen, IdUbicacion, IdEmbalaje, IdEstado) VALUES (COALESCE(NULLIF(CodigoBulto, ''), ''), IdAlmacen, NULL, NULLIF(IdEmbalaje, ''), 2);
  SET IdBulto = LAST_INSERT_ID();
  IF COALESCE(CodigoBulto, '') = '' THEN SET CodigoBulto = CONCAT('B', IdBulto); UPDATE Bultos b SET b.CodBulto = CodigoBulto WHERE b.IdBulto = IdBulto; END IF;
  INSERT INTO Bultos_Detalle (IdBulto, IdArticulo, NumLote, P1, P2, Cantidad) VALUES (IdBulto, IdArticulo, NULLIF(Lote, ''), NULLIF(P1, ''), NULLIF(P2, ''), Cantidad);
  CALL erp_MueveBulto(IdBulto, IdUbicacion);
  SET RETURN_VALUE = 1;
END //

-- The stored package CodBulto of the warehouse, with its location.
CREATE OR REPLACE PROCEDURE PDA_Bulto_Validar(OUT RETURN_VALUE int, IN CodBulto varchar(50), IN IdAlmacen int, OUT IdBulto int, OUT CodUbicacion varchar(50))
BEGIN
  SELECT b.IdBulto, u.Codigo INTO IdBulto, CodUbicacion FROM Bultos b LEFT JOIN Almacen_Ubicaciones u ON u.IdAlmacen = b.IdAlmacen AND u.IdUbicacion = b.IdUbicacion
  WHERE b.CodBulto = CodBulto AND b.IdAlmacen = IdAlmacen AND (SELECT COUNT(*) FROM Bultos x WHERE x.CodBulto = CodBulto AND x.IdAlmacen = IdAlmacen) = 1;
  IF IdBulto IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El bulto no existe en el almacén'; END IF;
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Bulto_BuscarPorCodigoBarras(OUT RETURN_VALUE int, IN CodBulto varchar(50), IN IdAlmacen int, OUT IdBulto int)
BEGIN
  SET IdBulto = COALESCE((SELECT MIN(b.IdBulto) FROM Bultos b WHERE b.CodBulto = CodBulto AND b.IdAlmacen = IdAlmacen), 0);
  SET RETURN_VALUE = 1;
END //

-- ===== Moving a package =====
-- A put-away job (internal) for the package: one line from its location, in progress on the session's machine.
CREATE OR REPLACE PROCEDURE PDA_Bulto_Ubicar(OUT RETURN_VALUE int, IN IdBulto int, OUT IdTrabajo int)
BEGIN
  DECLARE a int; DECLARE e int; DECLARE m varchar(50);
  CALL erp_SesionActual(@t, e, a, m);
  IF NOT EXISTS (SELECT 1 FROM Bultos b WHERE b.IdBulto = IdBulto AND b.IdAlmacen = a) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Bulto no encontrado'; END IF;
  INSERT INTO Trabajos_Almacen (IdTipoMov, IdTipoTrabajo, IdEstado, IdMaquina, IdEmpleado, IdAlmacen) VALUES (2, 2, 2, m, e, a);
  SET IdTrabajo = LAST_INSERT_ID();
  INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdBulto, IdUbicacion, IdEstado)
  SELECT IdTrabajo, b.IdBulto, b.IdUbicacion, 1 FROM Bultos b WHERE b.IdBulto = IdBulto;
  SET RETURN_VALUE = 1;
END //

-- Drops the packages of the job at CodUbicDestino and ends the job.
CREATE OR REPLACE PROCEDURE PSGA_PDA_Trabajo_Validar_ALL(OUT RETURN_VALUE int, IN IdAlmacen int, IN CodUbicDestino varchar(50), IN IdEmpleado int,
                                                        IN IdMaquina varchar(50), IN Trabajo int)
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicDestino);
  IF NOT EXISTS (SELECT 1 FROM Trabajos_Almacen t WHERE t.IdTrabajoAlm = Trabajo AND t.IdEstado < 3 AND t.IdMaquina <=> IdMaquina) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El trabajo no está en curso en esta máquina'; END IF;
  CALL erp_DejaBultos(Trabajo, 0, IdAlmacen, u, 0);
  UPDATE Trabajos_Almacen t SET t.IdEstado = 3, t.IdEmpleado = IdEmpleado WHERE t.IdTrabajoAlm = Trabajo;
  SET RETURN_VALUE = 1;
END //

-- ===== Transfer =====
-- The next line (after IdDocDetalle) still to do of a transfer job, which the machine takes.
CREATE OR REPLACE PROCEDURE pda_trabajo_proximodetalletraspaso(OUT RETURN_VALUE int, IN IdMaquina varchar(50), IN IdTrabajo int, INOUT IdDocDetalle int,
    OUT IdEstado int, OUT EsBulto int, OUT IdBulto int, OUT CodBulto varchar(50), OUT CodUbicacion varchar(50), OUT IdArticulo varchar(50), OUT Cantidad decimal(18,4))
BEGIN
  DECLARE n int;
  UPDATE Trabajos_Almacen t SET t.IdMaquina = IdMaquina, t.IdEstado = 2 WHERE t.IdTrabajoAlm = IdTrabajo AND t.IdEstado < 3;
  SET n = (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdDoc > COALESCE(IdDocDetalle, 0) ORDER BY d.Orden, d.IdDoc LIMIT 1);
  IF n IS NULL THEN SET n = (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 ORDER BY d.Orden, d.IdDoc LIMIT 1); END IF;
  SET IdDocDetalle = COALESCE(n, 0), IdEstado = 0, EsBulto = 0, IdBulto = 0, CodBulto = '', CodUbicacion = '', IdArticulo = '', Cantidad = 0;
  IF n IS NOT NULL THEN
    SELECT d.IdEstado, d.IdBulto IS NOT NULL, COALESCE(d.IdBulto, 0), COALESCE(b.CodBulto, ''), COALESCE(u.Codigo, ''), COALESCE(d.IdArticulo, ''), d.Cantidad
    INTO IdEstado, EsBulto, IdBulto, CodBulto, CodUbicacion, IdArticulo, Cantidad
    FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm LEFT JOIN Bultos b ON b.IdBulto = d.IdBulto
    LEFT JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t.IdAlmacen AND u.IdUbicacion = d.IdUbicacion WHERE d.IdDoc = n;
  END IF;
  SET RETURN_VALUE = 1;
END //

-- The same check for a transfer line.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_Traspaso_ConfirmaLecturaBulto(OUT RETURN_VALUE int, IN IdDocDetalle int, IN CodBulto varchar(50), IN IdAlmacen int, IN CodUbicacion varchar(50))
BEGIN
  CALL PDA_Trabajo_ConfirmaLecturaBulto(RETURN_VALUE, IdDocDetalle, CodBulto, IdAlmacen, CodUbicacion);
END //

-- Drops the read packages of the transfer at CodUbicacion; the job ends when no line is left.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_Traspaso_Validar(OUT RETURN_VALUE int, IN IdMaquina varchar(50), IN IdAlmacen int, IN CodUbicacion varchar(50), IN IdTrabajo int,
                                                         OUT Finalizado int)
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicacion);
  CALL erp_DejaBultos(IdTrabajo, 1, IdAlmacen, u, 0);
  SET Finalizado = NOT EXISTS (SELECT 1 FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3);
  UPDATE Trabajos_Almacen t SET t.IdEstado = IF(Finalizado, 3, 2), t.IdMaquina = IdMaquina WHERE t.IdTrabajoAlm = IdTrabajo;
  SET RETURN_VALUE = 1;
END //

-- ===== Goods receipt wizard =====
-- The wizard's header, with the supplier's pending orders of the warehouse to choose from.
CREATE OR REPLACE PROCEDURE PDA_Asistente_Recepcion_Cabecera_Crear(OUT RETURN_VALUE int, IN IdProveedor varchar(50), IN NumAlbProv varchar(50), IN FechaAlb datetime,
    IN IdUbicacionRecepcion int, IN GenerarOrdenRecep tinyint, IN Actualizar_Albaranes tinyint, IN IdOrdenRecepcion int, IN IdAlmacen int, OUT IdAsistente int)
BEGIN
  IF COALESCE(IdProveedor, '') = '' THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Falta el proveedor'; END IF;
  INSERT INTO TempAsis_PDA_Recepcion_Cabecera (IdProveedor, NumAlbProv, FechaAlb, IdUbicacionRecepcion, GenerarOrdenRecep, Actualizar_Albaranes, IdOrdenRecepcion, IdAlmacen)
  VALUES (IdProveedor, NumAlbProv, FechaAlb, IdUbicacionRecepcion, COALESCE(GenerarOrdenRecep, 0), COALESCE(Actualizar_Albaranes, 0), IdOrdenRecepcion, IdAlmacen);
  SET IdAsistente = LAST_INSERT_ID();
  INSERT INTO TempAsis_Pda_Recepcion_DocsRecep (IdAsistente, Objeto, IdDocObjeto, Seleccionado)
  SELECT IdAsistente, 'Pedido', p.IdPedido, 0 FROM Pedidos_Compra p WHERE p.IdProveedor = IdProveedor AND p.IdAlmacen = IdAlmacen AND p.Pendiente = 1;
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE PDA_Asistente_Recepcion_Lineas_Agregar(OUT RETURN_VALUE int, IN IdAsistente int, IN IdArticulo varchar(50), IN Cantidad decimal(18,4),
    IN Cajas int, IN NumLoteProv varchar(50), IN P1 varchar(50), IN P2 varchar(50), OUT IdLinea int)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM TempAsis_PDA_Recepcion_Cabecera c WHERE c.IdAsistente = IdAsistente) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El asistente no existe'; END IF;
  IF NOT EXISTS (SELECT 1 FROM Articulos a WHERE a.IdArticulo = IdArticulo) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Artículo no encontrado'; END IF;
  IF Cantidad <= 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Cantidad no válida'; END IF;
  INSERT INTO TempAsis_PDA_Recepcion_Lineas (IdAsistente, IdArticulo, Cantidad, Cajas, NumLoteProv, P1, P2) VALUES (IdAsistente, IdArticulo, Cantidad, COALESCE(Cajas, 1), NumLoteProv, P1, P2);
  SET IdLinea = LAST_INSERT_ID();
  SET RETURN_VALUE = 1;
END //

-- Deletes one line (IdLinea, or IdDetalle) of the wizard, or all of them when neither is given.
CREATE OR REPLACE PROCEDURE PDA_Asistente_Recepcion_Lineas_Borrar(OUT RETURN_VALUE int, IN IdAsistente int, IN IdLinea int, IN IdDetalle int)
BEGIN
  IF IdAsistente IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Falta el asistente'; END IF;
  DELETE FROM TempAsis_PDA_Recepcion_Lineas WHERE TempAsis_PDA_Recepcion_Lineas.IdAsistente = IdAsistente
    AND (COALESCE(IdLinea, IdDetalle) IS NULL OR TempAsis_PDA_Recepcion_Lineas.IdLinea = COALESCE(IdLinea, IdDetalle));
  SET RETURN_VALUE = 1;
END //

-- The receipt note of the wizard: one package per line at the receipt location, in stock there; the selected orders
-- are no longer pending.
CREATE OR REPLACE PROCEDURE PDA_Asistente_Recepcion(OUT RETURN_VALUE int, IN IdAsistente int, OUT IdAlbaran int)
BEGIN
  DECLARE a int; DECLARE u int; DECLARE l int; DECLARE b int; DECLARE done int DEFAULT 0;
  DECLARE c CURSOR FOR SELECT x.IdLinea FROM TempAsis_PDA_Recepcion_Lineas x WHERE x.IdAsistente = IdAsistente ORDER BY x.IdLinea;
  DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
  SELECT h.IdAlmacen, h.IdUbicacionRecepcion INTO a, u FROM TempAsis_PDA_Recepcion_Cabecera h WHERE h.IdAsistente = IdAsistente;
  IF NOT EXISTS (SELECT 1 FROM TempAsis_PDA_Recepcion_Lineas x WHERE x.IdAsistente = IdAsistente) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El asistente no tiene líneas'; END IF;
  INSERT INTO Albaranes_Compra (IdProveedor, NumAlbProv, FechaAlb, IdAlmacen)
  SELECT h.IdProveedor, h.NumAlbProv, h.FechaAlb, h.IdAlmacen FROM TempAsis_PDA_Recepcion_Cabecera h WHERE h.IdAsistente = IdAsistente;
  SET IdAlbaran = LAST_INSERT_ID();
  OPEN c;
  r: LOOP
    FETCH c INTO l; IF done THEN LEAVE r; END IF;
    INSERT INTO Bultos (CodBulto, IdAlmacen, IdUbicacion, IdEstado) VALUES ('', a, NULL, 2);
    SET b = LAST_INSERT_ID();
    UPDATE Bultos x SET x.CodBulto = CONCAT('B', b) WHERE x.IdBulto = b;
    INSERT INTO Bultos_Detalle (IdBulto, IdArticulo, NumLote, P1, P2, Cantidad)
    SELECT b, x.IdArticulo, x.NumLoteProv, x.P1, x.P2, x.Cantidad FROM TempAsis_PDA_Recepcion_Lineas x WHERE x.IdLinea = l;
    IF u IS NOT NULL THEN CALL erp_MueveBulto(b, u); END IF;
    INSERT INTO Albaranes_Compra_Lineas (IdAlbaran, IdLinea, IdArticulo, Cantidad, NumLote, P1, P2, IdBulto)
    SELECT IdAlbaran, l, x.IdArticulo, x.Cantidad, x.NumLoteProv, x.P1, x.P2, b FROM TempAsis_PDA_Recepcion_Lineas x WHERE x.IdLinea = l;
  END LOOP;
  CLOSE c;
  UPDATE Pedidos_Compra p JOIN TempAsis_Pda_Recepcion_DocsRecep d ON d.Objeto = 'Pedido' AND d.IdDocObjeto = p.IdPedido
  SET p.Pendiente = 0 WHERE d.IdAsistente = IdAsistente AND d.Seleccionado = 1;
  SET RETURN_VALUE = 1;
END //

-- ===== Stock count =====
-- The data of a count line: its job, whether packages or items are at its location, whether the count is blind.
CREATE OR REPLACE PROCEDURE erp_DatosDetalleInventario(n int, OUT IdTrabajo int, OUT HayBultos int, OUT HayArticulos int, OUT EsCiego int, OUT CodUbicacion varchar(50))
BEGIN
  SET IdTrabajo = 0, HayBultos = 0, HayArticulos = 0, EsCiego = 0, CodUbicacion = '';
  IF n IS NOT NULL THEN
    SELECT d.IdTrabajoAlm, u.Codigo,
           EXISTS (SELECT 1 FROM Bultos b WHERE b.IdAlmacen = t.IdAlmacen AND b.IdUbicacion = d.IdUbicacion),
           EXISTS (SELECT 1 FROM Articulos_Stock_Ubicaciones s WHERE s.IdAlmacen = t.IdAlmacen AND s.IdUbicacion = d.IdUbicacion AND s.Stock <> 0)
    INTO IdTrabajo, CodUbicacion, HayBultos, HayArticulos
    FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
    JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t.IdAlmacen AND u.IdUbicacion = d.IdUbicacion WHERE d.IdDoc = n;
  END IF;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Trabajo_ProximoDetalleInventario(OUT RETURN_VALUE int, INOUT IdTrabajo int, INOUT IdDocDetalle int, OUT HayBultos int,
    OUT HayArticulos int, OUT EsCiego int, OUT CodUbicacion varchar(50))
BEGIN
  DECLARE n int DEFAULT (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdDoc > COALESCE(IdDocDetalle, 0)
                         ORDER BY d.IdDoc LIMIT 1);
  SET IdDocDetalle = COALESCE(n, 0);
  CALL erp_DatosDetalleInventario(n, @j, HayBultos, HayArticulos, EsCiego, CodUbicacion);
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Trabajo_Datos_DetalleInventario(OUT RETURN_VALUE int, INOUT IdTrabajo int, INOUT IdDocDetalle int, OUT HayBultos int,
    OUT HayArticulos int, OUT EsCiego int, OUT CodUbicacion varchar(50))
BEGIN
  DECLARE n int DEFAULT (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle AND d.IdEstado < 3);
  SET IdDocDetalle = COALESCE(n, 0);
  CALL erp_DatosDetalleInventario(n, IdTrabajo, HayBultos, HayArticulos, EsCiego, CodUbicacion);
  SET RETURN_VALUE = 1;
END //

-- A count job of one location, in progress on the machine.
CREATE OR REPLACE PROCEDURE PDA_GeneraConteoUbic(OUT RETURN_VALUE int, IN IdAlmacen int, IN CodigoUbic varchar(50), IN IdEmpleado int, IN IdMaquina varchar(50),
                                                 OUT IdTrabajo int, OUT IdDocDetalle int)
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodigoUbic);
  INSERT INTO Trabajos_Almacen (IdTipoMov, IdTipoTrabajo, IdEstado, IdMaquina, IdEmpleado, IdAlmacen) VALUES (2, 4, 2, IdMaquina, IdEmpleado, IdAlmacen);
  SET IdTrabajo = LAST_INSERT_ID();
  INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdUbicacion) VALUES (IdTrabajo, u);
  SET IdDocDetalle = LAST_INSERT_ID();
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE pda_trabajo_anulalecturainventario(OUT RETURN_VALUE int, IN IdDocLectura int)
BEGIN
  DELETE FROM Trabajos_Almacen_Lecturas WHERE Trabajos_Almacen_Lecturas.IdDocLectura = IdDocLectura;
  SET RETURN_VALUE = 1;
END //

-- Keeps a read of the count line; CantRegularizar is what the location's stock of that item/lot/properties must change by.
CREATE OR REPLACE PROCEDURE erp_ValidaLecturaInventario(IdDocDetalle int, INOUT IdDocLectura int, IdBulto int, IdArticulo varchar(50), Lote varchar(50),
    P1 varchar(50), P2 varchar(50), Cantidad decimal(18,4), OUT CantRegularizar decimal(18,4))
BEGIN
  DECLARE a int; DECLARE u int;
  SELECT t.IdAlmacen, d.IdUbicacion INTO a, u FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
  WHERE d.IdDoc = IdDocDetalle AND d.IdEstado < 3;
  IF u IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Línea de inventario no encontrada'; END IF;
  IF NOT EXISTS (SELECT 1 FROM Articulos x WHERE x.IdArticulo = IdArticulo) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Artículo no encontrado'; END IF;
  IF Cantidad < 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Cantidad no válida'; END IF;
  DELETE FROM Trabajos_Almacen_Lecturas WHERE Trabajos_Almacen_Lecturas.IdDocLectura = IdDocLectura;
  INSERT INTO Trabajos_Almacen_Lecturas (IdDoc, IdBulto, IdArticulo, NumLote, P1, P2, Cantidad)
  VALUES (IdDocDetalle, NULLIF(IdBulto, 0), IdArticulo, COALESCE(Lote, ''), COALESCE(P1, ''), COALESCE(P2, ''), Cantidad);
  SET IdDocLectura = LAST_INSERT_ID();
  SET CantRegularizar = (SELECT SUM(r.Cantidad) FROM Trabajos_Almacen_Lecturas r WHERE r.IdDoc = IdDocDetalle AND r.IdArticulo = IdArticulo
                           AND r.NumLote = COALESCE(Lote, '') AND r.P1 = COALESCE(P1, '') AND r.P2 = COALESCE(P2, ''))
                      - COALESCE((SELECT s.Stock FROM Articulos_Stock_Ubicaciones s WHERE s.IdAlmacen = a AND s.IdUbicacion = u AND s.IdArticulo = IdArticulo
                           AND s.NumLote = COALESCE(Lote, '') AND s.P1 = COALESCE(P1, '') AND s.P2 = COALESCE(P2, '')), 0);
END //

CREATE OR REPLACE PROCEDURE PDA_Trabajo_ValidaLecturaInventario(OUT RETURN_VALUE int, IN IdTrabajo int, IN IdDocDetalle int, INOUT IdDocLectura int,
    IN CodBarras varchar(50), IN IdBulto int, IN IdArticulo varchar(50), IN Lote varchar(50), IN P1 varchar(50), IN Cantidad decimal(18,4), OUT CantRegularizar decimal(18,4))
BEGIN
  CALL erp_ValidaLecturaInventario(IdDocDetalle, IdDocLectura, IdBulto, IdArticulo, Lote, P1, '', Cantidad, CantRegularizar);
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE PDA_Trabajo_ValidaLecturaInventarioPropiedades(OUT RETURN_VALUE int, IN IdTrabajo int, IN IdDocDetalle int, INOUT IdDocLectura int,
    IN CodBarras varchar(50), IN IdBulto int, IN IdArticulo varchar(50), IN Lote varchar(50), IN P1 varchar(50), IN Cantidad decimal(18,4),
    OUT CantRegularizar decimal(18,4), IN P2 varchar(50))
BEGIN
  CALL erp_ValidaLecturaInventario(IdDocDetalle, IdDocLectura, IdBulto, IdArticulo, Lote, P1, P2, Cantidad, CantRegularizar);
  SET RETURN_VALUE = 1;
END //

-- The packages stored at the count line's location (the rows) and how many (NumBultos).
CREATE OR REPLACE PROCEDURE pda_trabajo_inventario_bultoubicacion(OUT RETURN_VALUE int, IN IdDocDetalle int, OUT NumBultos int)
BEGIN
  SELECT b.IdBulto, b.CodBulto FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
  JOIN Bultos b ON b.IdAlmacen = t.IdAlmacen AND b.IdUbicacion = d.IdUbicacion WHERE d.IdDoc = IdDocDetalle ORDER BY b.CodBulto;
  SET NumBultos = (SELECT COUNT(*) FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
                   JOIN Bultos b ON b.IdAlmacen = t.IdAlmacen AND b.IdUbicacion = d.IdUbicacion WHERE d.IdDoc = IdDocDetalle);
  SET RETURN_VALUE = 1;
END //

-- Confirms the count line: the location's stock becomes what was read; the job ends with its last line.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ConfirmaLecturaInventario(OUT RETURN_VALUE int, IN EsBulto tinyint, IN IdDocDetalle int, IN IdDocLectura int)
BEGIN
  DECLARE a int; DECLARE u int; DECLARE j int;
  SELECT t.IdAlmacen, d.IdUbicacion, t.IdTrabajoAlm INTO a, u, j FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
  WHERE d.IdDoc = IdDocDetalle AND d.IdEstado < 3;
  IF u IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Línea de inventario no encontrada'; END IF;
  DELETE FROM Articulos_Stock_Ubicaciones WHERE Articulos_Stock_Ubicaciones.IdAlmacen = a AND Articulos_Stock_Ubicaciones.IdUbicacion = u;
  INSERT INTO Articulos_Stock_Ubicaciones (IdAlmacen, IdUbicacion, IdArticulo, NumLote, P1, P2, Stock)
  SELECT a, u, r.IdArticulo, r.NumLote, r.P1, r.P2, SUM(r.Cantidad) FROM Trabajos_Almacen_Lecturas r WHERE r.IdDoc = IdDocDetalle
  GROUP BY r.IdArticulo, r.NumLote, r.P1, r.P2;
  UPDATE Trabajos_Almacen_Detalle d SET d.IdEstado = 3 WHERE d.IdDoc = IdDocDetalle;
  UPDATE Trabajos_Almacen t SET t.IdEstado = 3 WHERE t.IdTrabajoAlm = j AND NOT EXISTS (SELECT 1 FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = j AND d.IdEstado < 3);
  SET RETURN_VALUE = 1;
END //

-- ===== Picking =====
-- StockOK: the location holds at least Cantidad of the item (with its lot and properties when given).
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ValidaEntradaPickingPropiedades(OUT RETURN_VALUE int, IN IdAlmacen int, IN CodUbicacion varchar(50), IN CodBarras varchar(50),
    IN IdArticulo varchar(50), IN P1 varchar(50), IN Lote varchar(50), IN Cantidad decimal(18,4), OUT StockOK tinyint(1), OUT GeneraBulto tinyint(1),
    OUT IdEmbalaje varchar(50), IN P2 varchar(50))
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicacion);
  SET StockOK = COALESCE((SELECT SUM(s.Stock) FROM Articulos_Stock_Ubicaciones s WHERE s.IdAlmacen = IdAlmacen AND s.IdUbicacion = u AND s.IdArticulo = IdArticulo
                           AND (COALESCE(Lote, '') = '' OR s.NumLote = Lote) AND (COALESCE(P1, '') = '' OR s.P1 = P1) AND (COALESCE(P2, '') = '' OR s.P2 = P2)), 0) >= Cantidad;
  SET GeneraBulto = 0, IdEmbalaje = COALESCE((SELECT a.IdEmbalaje FROM Articulos a WHERE a.IdArticulo = IdArticulo), '');
  SET RETURN_VALUE = 1;
END //

-- Adds a picked line (item, quantity, source location) to the machine's picking job, creating the job when IdTrabajo is 0.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ProcesaLecturaPickingPropiedades(OUT RETURN_VALUE int, INOUT IdTrabajo int, INOUT IdDocDetalle int, IN IdAlmacen int,
    IN CodUbicacion varchar(50), IN IdMaquina varchar(50), IN CodBarras varchar(50), IN IdArticulo varchar(50), IN P1 varchar(50), IN Lote varchar(50),
    IN Cantidad decimal(18,4), IN IdEmbalaje varchar(50), IN P2 varchar(50))
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicacion);
  IF NOT EXISTS (SELECT 1 FROM Articulos a WHERE a.IdArticulo = IdArticulo) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Artículo no encontrado'; END IF;
  IF COALESCE(IdTrabajo, 0) = 0 THEN
    INSERT INTO Trabajos_Almacen (IdTipoMov, IdTipoTrabajo, IdEstado, IdMaquina, IdAlmacen) VALUES (0, 1, 2, IdMaquina, IdAlmacen);
    SET IdTrabajo = LAST_INSERT_ID();
  END IF;
  INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, IdArticulo, NumLote, P1, P2, Cantidad, CantidadLeida, IdUbicacion, IdEstado)
  VALUES (IdTrabajo, IdArticulo, NULLIF(Lote, ''), NULLIF(P1, ''), NULLIF(P2, ''), Cantidad, Cantidad, u, 1);
  SET IdDocDetalle = LAST_INSERT_ID();
  SET RETURN_VALUE = 1;
END //

-- The data of a job line: item, quantity, lot, properties, source location and package.
CREATE OR REPLACE PROCEDURE erp_DatosLinea(n int, OUT IdArticulo varchar(50), OUT Cantidad decimal(18,4), OUT Lote varchar(50), OUT P1 varchar(50),
                                          OUT P2 varchar(50), OUT CodUbicacion varchar(50), OUT IdBulto int, OUT CodBulto varchar(50))
BEGIN
  SET IdArticulo = '', Cantidad = 0, Lote = '', P1 = '', P2 = '', CodUbicacion = '', IdBulto = 0, CodBulto = '';
  IF n IS NOT NULL THEN
    SELECT COALESCE(d.IdArticulo, ''), d.Cantidad - d.CantidadLeida, COALESCE(d.NumLote, ''), COALESCE(d.P1, ''), COALESCE(d.P2, ''), COALESCE(u.Codigo, ''),
           COALESCE(d.IdBulto, 0), COALESCE(b.CodBulto, '')
    INTO IdArticulo, Cantidad, Lote, P1, P2, CodUbicacion, IdBulto, CodBulto
    FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm LEFT JOIN Bultos b ON b.IdBulto = d.IdBulto
    LEFT JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t.IdAlmacen AND u.IdUbicacion = d.IdUbicacion WHERE d.IdDoc = n;
  END IF;
END //

-- The next line still to place (read, not done) of a job after IdDocDetalle; 0 when none.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ProximoDetalleTrabajo(OUT RETURN_VALUE int, IN IdTrabajo int, INOUT IdDocDetalle int, OUT IdArticulo varchar(50),
    OUT Cantidad decimal(18,4), OUT Lote varchar(50), OUT CodUbicacion varchar(50))
BEGIN
  DECLARE n int DEFAULT (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdDoc > COALESCE(IdDocDetalle, 0)
                         ORDER BY d.IdDoc LIMIT 1);
  SET IdDocDetalle = COALESCE(n, 0);
  CALL erp_DatosLinea(n, IdArticulo, Cantidad, Lote, @p1, @p2, CodUbicacion, @b, @cb);
  SET Cantidad = IF(n IS NULL, 0, (SELECT d.Cantidad FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = n));
  SET RETURN_VALUE = 1;
END //

-- The next open line of an inbound (put-away) job after IdDocDetalle, in the same job.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ProximoDetalleEntrada(OUT RETURN_VALUE int, INOUT IdDocDetalle int, OUT IdTrabajo int, OUT IdArticulo varchar(50),
    OUT Cantidad decimal(18,4), OUT CodUbicacion varchar(50), OUT IdBulto int)
BEGIN
  DECLARE n int;
  SET IdTrabajo = COALESCE((SELECT d.IdTrabajoAlm FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle), 0);
  SET n = (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdDoc > IdDocDetalle ORDER BY d.IdDoc LIMIT 1);
  SET IdDocDetalle = COALESCE(n, 0);
  CALL erp_DatosLinea(n, IdArticulo, Cantidad, @l, @p1, @p2, CodUbicacion, IdBulto, @cb);
  SET RETURN_VALUE = 1;
END //

-- Disponible: the location exists in the warehouse and holds no package other than IdBulto.
CREATE OR REPLACE PROCEDURE PDA_Ubicacion_Disponible(OUT RETURN_VALUE int, IN IdAlmacen int, IN CodUbicacion varchar(50), IN IdDocDetalle int, IN IdBulto int,
    IN IdArticulo varchar(50), IN Cantidad decimal(18,4), OUT Disponible int)
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicacion);
  SET Disponible = NOT EXISTS (SELECT 1 FROM Bultos b WHERE b.IdAlmacen = IdAlmacen AND b.IdUbicacion = u AND b.IdBulto <> COALESCE(IdBulto, 0));
  SET RETURN_VALUE = 1;
END //

-- Drops a picked line at the destination read: the stock moves from its source location there; the line is done.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ConfirmaLecturaPickingDestino(OUT RETURN_VALUE int, IN IdDocDetalle int, IN IdAlmacen int, IN CodUbicLectura varchar(50),
    IN ArticuloBultoLectura varchar(50), IN LoteLectura varchar(50), IN CantidadLectura decimal(18,4), IN IdEmbalaje varchar(50))
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicLectura);
  DECLARE o int; DECLARE art varchar(50); DECLARE lot varchar(50); DECLARE q1 varchar(50); DECLARE q2 varchar(50);
  SELECT d.IdUbicacion, d.IdArticulo, d.NumLote, d.P1, d.P2 INTO o, art, lot, q1, q2 FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle AND d.IdEstado < 3;
  IF art IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Línea no encontrada'; END IF;
  IF COALESCE(ArticuloBultoLectura, '') NOT IN ('', art) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El artículo leído no es el de la línea'; END IF;
  IF CantidadLectura <= 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Cantidad no válida'; END IF;
  CALL erp_MueveStock(IdAlmacen, o, art, COALESCE(NULLIF(LoteLectura, ''), lot), q1, q2, -CantidadLectura);
  CALL erp_MueveStock(IdAlmacen, u, art, COALESCE(NULLIF(LoteLectura, ''), lot), q1, q2, CantidadLectura);
  UPDATE Trabajos_Almacen_Detalle d SET d.IdEstado = 3, d.CantidadLeida = CantidadLectura, d.IdAlmacenDestino = IdAlmacen, d.IdUbicacionDestino = u
  WHERE d.IdDoc = IdDocDetalle;
  SET RETURN_VALUE = 1;
END //

-- Ends the job of the line (its open lines are dropped from it).
CREATE OR REPLACE PROCEDURE PDA_Trabajo_Picking_Finalizar(OUT RETURN_VALUE int, IN IdDocDetalle int)
BEGIN
  DECLARE j int DEFAULT (SELECT d.IdTrabajoAlm FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle);
  IF j IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Línea no encontrada'; END IF;
  DELETE FROM Trabajos_Almacen_Detalle WHERE Trabajos_Almacen_Detalle.IdTrabajoAlm = j AND Trabajos_Almacen_Detalle.IdEstado = 0;
  UPDATE Trabajos_Almacen t SET t.IdEstado = 3 WHERE t.IdTrabajoAlm = j;
  SET RETURN_VALUE = 1;
END //

-- Moves what is left of a line to another location of the warehouse holding the item: a new line (IdDocDetalle).
CREATE OR REPLACE PROCEDURE PDA_Trabajo_BuscaNuevaUbicacion(OUT RETURN_VALUE int, INOUT IdDocDetalle int)
BEGIN
  DECLARE u int;
  SET u = (SELECT s.IdUbicacion FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
           JOIN Articulos_Stock_Ubicaciones s ON s.IdAlmacen = t.IdAlmacen AND s.IdArticulo = d.IdArticulo AND s.IdUbicacion <> d.IdUbicacion
           WHERE d.IdDoc = IdDocDetalle AND s.Stock > 0 ORDER BY s.Stock DESC, s.IdUbicacion LIMIT 1);
  IF u IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'No hay otra ubicación con stock'; END IF;
  INSERT INTO Trabajos_Almacen_Detalle (IdTrabajoAlm, Orden, IdArticulo, NumLote, P1, P2, Cantidad, IdUbicacion, IdExpedicion, IdDestinatario)
  SELECT d.IdTrabajoAlm, d.Orden, d.IdArticulo, d.NumLote, d.P1, d.P2, d.Cantidad - d.CantidadLeida, u, d.IdExpedicion, d.IdDestinatario
  FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle;
  UPDATE Trabajos_Almacen_Detalle d SET d.Cantidad = d.CantidadLeida, d.IdEstado = IF(d.CantidadLeida > 0, 3, d.IdEstado) WHERE d.IdDoc = IdDocDetalle;
  DELETE FROM Trabajos_Almacen_Detalle WHERE Trabajos_Almacen_Detalle.IdDoc = IdDocDetalle AND Trabajos_Almacen_Detalle.Cantidad = 0;
  SET IdDocDetalle = LAST_INSERT_ID();
  SET RETURN_VALUE = 1;
END //

-- Cantidad_Leida of the unit Unidad_Leida in units of stock.
CREATE OR REPLACE PROCEDURE pPDA_DameCantidadProducto(OUT RETURN_VALUE int, IN IdArticulo varchar(50), IN NumLote varchar(50), IN IdEmbalaje varchar(50),
    IN Unidad_Leida varchar(20), IN Cantidad_Leida decimal(18,4), OUT Cantidad decimal(18,4))
BEGIN
  SET Cantidad = Cantidad_Leida * COALESCE((SELECT x.Factor FROM Articulos_Unidades x WHERE x.IdArticulo = IdArticulo AND x.TipoCantidad = Unidad_Leida), 1);
  SET RETURN_VALUE = 1;
END //

-- ===== Load-order preparation =====
-- The line data of a preparation job line.
CREATE OR REPLACE PROCEDURE erp_DetalleOrden(IdOrden int, IdMaquina varchar(50), Desde int, INOUT IdTrabajo int, OUT IdDocDetalle int, OUT EsBulto int,
                                            OUT IdBultoPicking int, OUT IdEstado int)
BEGIN
  IF COALESCE(IdTrabajo, 0) = 0 THEN
    SET IdTrabajo = COALESCE((SELECT t.IdTrabajoAlm FROM Trabajos_Almacen t WHERE t.IdOrden = IdOrden AND t.IdEstado < 3 AND (t.IdMaquina IS NULL OR t.IdMaquina = IdMaquina)
                              ORDER BY t.IdMaquina <=> IdMaquina DESC, t.IdTrabajoAlm LIMIT 1), 0);
  END IF;
  UPDATE Trabajos_Almacen t SET t.IdMaquina = IdMaquina, t.IdEstado = 2 WHERE t.IdTrabajoAlm = IdTrabajo AND t.IdEstado < 3;
  SET IdDocDetalle = COALESCE((SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdDoc > COALESCE(Desde, 0)
                               ORDER BY d.Orden, d.IdDoc LIMIT 1), 0);
  SET EsBulto = COALESCE((SELECT d.IdBulto IS NOT NULL FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle), 0);
  SET IdEstado = COALESCE((SELECT d.IdEstado FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle), 0);
  SET IdBultoPicking = COALESCE((SELECT t.IdBultoPicking FROM Trabajos_Almacen t WHERE t.IdTrabajoAlm = IdTrabajo), 0);
END //

CREATE OR REPLACE PROCEDURE pSGA_PDA_Trabajo_DatosDetalleOrden(OUT RETURN_VALUE int, IN IdOrden int, IN IdMaquina varchar(50), INOUT IdTrabajo int, INOUT IdDocDetalle int,
    OUT EsBulto int, OUT IdBultoPicking int, OUT IdEstado int, IN IdEmpleado int)
BEGIN
  CALL erp_DetalleOrden(IdOrden, IdMaquina, IF(COALESCE(IdDocDetalle, 0) = 0, 0, IdDocDetalle - 1), IdTrabajo, IdDocDetalle, EsBulto, IdBultoPicking, IdEstado);
  IF IdTrabajo = 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'La orden no tiene trabajos pendientes'; END IF;
  UPDATE Trabajos_Almacen t SET t.IdEmpleado = IdEmpleado WHERE t.IdTrabajoAlm = IdTrabajo;
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE PDA_Trabajo_ProximoDetalleOrden(OUT RETURN_VALUE int, IN IdOrden int, IN IdMaquina varchar(50), INOUT IdTrabajo int, INOUT IdDocDetalle int,
    OUT EsBulto int, OUT IdBultoPicking int, OUT IdEstado int)
BEGIN
  CALL erp_DetalleOrden(IdOrden, IdMaquina, IdDocDetalle, IdTrabajo, IdDocDetalle, EsBulto, IdBultoPicking, IdEstado);
  SET RETURN_VALUE = 1;
END //

-- Coincide: both packages hold the same items, lots and quantities.
CREATE OR REPLACE PROCEDURE PDA_Bulto_CoincideContenido(OUT RETURN_VALUE int, IN CodBulto1 varchar(50), IN CodBulto2 varchar(50), OUT Coincide int)
BEGIN
  SET Coincide = (SELECT GROUP_CONCAT(d.IdArticulo, '|', COALESCE(d.NumLote, ''), '|', d.Cantidad ORDER BY d.IdArticulo, d.NumLote, d.Cantidad)
                  FROM Bultos_Detalle d JOIN Bultos b ON b.IdBulto = d.IdBulto WHERE b.CodBulto = CodBulto1)
             <=> (SELECT GROUP_CONCAT(d.IdArticulo, '|', COALESCE(d.NumLote, ''), '|', d.Cantidad ORDER BY d.IdArticulo, d.NumLote, d.Cantidad)
                  FROM Bultos_Detalle d JOIN Bultos b ON b.IdBulto = d.IdBulto WHERE b.CodBulto = CodBulto2);
  SET RETURN_VALUE = 1;
END //

-- The package read (CodBulto at CodUbicacion) must be the line's package at its location; the line is then read.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ConfirmaLecturaBulto(OUT RETURN_VALUE int, IN IdDocDetalle int, IN CodBulto varchar(50), IN IdAlmacen int, IN CodUbicacion varchar(50))
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Trabajos_Almacen_Detalle d JOIN Bultos b ON b.IdBulto = d.IdBulto
                 JOIN Almacen_Ubicaciones u ON u.IdAlmacen = b.IdAlmacen AND u.IdUbicacion = b.IdUbicacion
                 WHERE d.IdDoc = IdDocDetalle AND b.CodBulto = CodBulto AND b.IdAlmacen = IdAlmacen AND u.Codigo = CodUbicacion) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El bulto leído no es el de la línea o no está en la ubicación'; END IF;
  UPDATE Trabajos_Almacen_Detalle d SET d.IdEstado = 1 WHERE d.IdDoc = IdDocDetalle;
  SET RETURN_VALUE = 1;
END //

-- The package the job fills: IdBulto, or a new one of the packaging IdEmbalaje when IdBulto is 0.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_EstableceBultoPicking(OUT RETURN_VALUE int, IN IdAlmacen int, IN IdTrabajo int, INOUT IdBulto int, IN IdEmbalaje varchar(50))
BEGIN
  IF COALESCE(IdBulto, 0) = 0 THEN
    INSERT INTO Bultos (CodBulto, IdAlmacen, IdEmbalaje, IdEstado) VALUES ('', IdAlmacen, NULLIF(IdEmbalaje, ''), 1);
    SET IdBulto = LAST_INSERT_ID();
    UPDATE Bultos b SET b.CodBulto = CONCAT('B', IdBulto) WHERE b.IdBulto = IdBulto;
  ELSEIF NOT EXISTS (SELECT 1 FROM Bultos b WHERE b.IdBulto = IdBulto AND b.IdAlmacen = IdAlmacen) THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Bulto no encontrado';
  END IF;
  UPDATE Trabajos_Almacen t SET t.IdBultoPicking = IdBulto WHERE t.IdTrabajoAlm = IdTrabajo;
  SET RETURN_VALUE = 1;
END //

-- Orders the open lines of the job by the codes of their locations.
CREATE OR REPLACE PROCEDURE pda_trabajo_reordenar(OUT RETURN_VALUE int, IN IdTrabajo int)
BEGIN
  UPDATE Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
  JOIN (SELECT d2.IdDoc, ROW_NUMBER() OVER (ORDER BY u.Codigo, d2.IdDoc) AS n FROM Trabajos_Almacen_Detalle d2 JOIN Trabajos_Almacen t2 ON t2.IdTrabajoAlm = d2.IdTrabajoAlm
        LEFT JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t2.IdAlmacen AND u.IdUbicacion = d2.IdUbicacion WHERE d2.IdTrabajoAlm = IdTrabajo) o ON o.IdDoc = d.IdDoc
  SET d.Orden = o.n;
  SET RETURN_VALUE = 1;
END //

-- The next open line of the same job after IdDocDetalle (0 when none), with its data.
CREATE OR REPLACE PROCEDURE pda_trabajo_siguientedetallesalida(OUT RETURN_VALUE int, INOUT IdDocDetalle int, OUT IdArticulo varchar(50), OUT Cantidad decimal(18,4),
    OUT Lote varchar(50), OUT CodUbicacion varchar(50))
BEGIN
  DECLARE n int;
  SET n = (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen_Detalle c ON c.IdTrabajoAlm = d.IdTrabajoAlm
           WHERE c.IdDoc = IdDocDetalle AND d.IdDoc <> c.IdDoc AND d.IdEstado < 3 AND (d.Orden, d.IdDoc) > (c.Orden, c.IdDoc) ORDER BY d.Orden, d.IdDoc LIMIT 1);
  SET IdDocDetalle = COALESCE(n, 0);
  CALL erp_DatosLinea(n, IdArticulo, Cantidad, Lote, @p1, @p2, CodUbicacion, @b, @cb);
  SET RETURN_VALUE = 1;
END //

-- The location read must be one of the load order's open lines.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_Picking_Validar(OUT RETURN_VALUE int, IN IdMaquina varchar(50), IN IdAlmacen int, IN CodUbicacion varchar(50), IN IdOrden int,
                                                        OUT IdDocDetalle int)
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicacion);
  SET IdDocDetalle = (SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
                      WHERE t.IdOrden = IdOrden AND t.IdEstado < 3 AND d.IdEstado < 3 AND d.IdUbicacion = u ORDER BY d.Orden, d.IdDoc LIMIT 1);
  IF IdDocDetalle IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'La ubicación no es de la orden'; END IF;
  SET RETURN_VALUE = 1;
END //

-- LiquidarBulto: a stored package at the line's location holds exactly what the line still needs (it can go whole).
CREATE OR REPLACE PROCEDURE PDA_Ubicacion_BultoLiquidar(OUT RETURN_VALUE int, IN IdDocDetalle int, IN CodUbicacion varchar(50), OUT LiquidarBulto int,
    OUT CodBultoLiquidar varchar(50), OUT IdBultoLiquidar int)
BEGIN
  SET IdBultoLiquidar = COALESCE((SELECT b.IdBulto FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
      JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t.IdAlmacen AND u.Codigo = CodUbicacion
      JOIN Bultos b ON b.IdAlmacen = t.IdAlmacen AND b.IdUbicacion = u.IdUbicacion AND b.IdEstado = 2
      JOIN Bultos_Detalle bd ON bd.IdBulto = b.IdBulto
      WHERE d.IdDoc = IdDocDetalle GROUP BY b.IdBulto, d.IdArticulo, d.Cantidad, d.CantidadLeida
      HAVING COUNT(*) = 1 AND MIN(bd.IdArticulo) = d.IdArticulo AND SUM(bd.Cantidad) = d.Cantidad - d.CantidadLeida ORDER BY b.IdBulto LIMIT 1), 0);
  SET LiquidarBulto = IdBultoLiquidar <> 0, CodBultoLiquidar = COALESCE((SELECT b.CodBulto FROM Bultos b WHERE b.IdBulto = IdBultoLiquidar), '');
  SET RETURN_VALUE = 1;
END //

-- LecturaOK: the location read is the line's; the line's item, description, lot and P1 come back.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ValidaLecturaPicking(OUT RETURN_VALUE int, IN IdDocDetalle int, OUT LecturaOK int, IN IdAlmacen int, IN CodUbicacion varchar(50),
    OUT Lectura varchar(50), OUT IdArticulo varchar(50), OUT Descrip varchar(255), OUT Lote varchar(50), OUT LoteOK int, OUT P1 varchar(50), OUT DescP1 varchar(255))
BEGIN
  DECLARE c varchar(50);
  CALL erp_DatosLinea(IdDocDetalle, IdArticulo, @q, Lote, P1, @p2, c, @b, @cb);
  IF IdArticulo = '' THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Línea no encontrada'; END IF;
  SET LecturaOK = c = CodUbicacion, Lectura = CodUbicacion, LoteOK = Lote <> '';
  SET Descrip = (SELECT a.Descrip FROM Articulos a WHERE a.IdArticulo = IdArticulo);
  SET DescP1 = COALESCE((SELECT v.Descrip FROM PropiedadesStock_Valores v WHERE v.IdPropiedad = 'P1' AND v.Valor = P1), '');
  SET RETURN_VALUE = 1;
END //

-- Records the quantity picked for the line into the job's package (or the whole package IdBultoLiquidar); TodosRecogidos
-- when the job has no open line left.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_ConfirmaLecturaPicking(OUT RETURN_VALUE int, IN IdDocDetalle int, IN IdAlmacen int, IN CodUbicLectura varchar(50),
    IN CodBarrasLectura varchar(50), IN ArticuloBultoLectura varchar(50), IN LoteLectura varchar(50), IN P1Lectura varchar(50), IN CantidadLectura decimal(18,4),
    IN IdBultoLiquidar int, IN IdTrabajo int, OUT TodosRecogidos int)
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicLectura);
  DECLARE art varchar(50); DECLARE q2 varchar(50); DECLARE bp int;
  SELECT d.IdArticulo, d.P2 INTO art, q2 FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle AND d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdUbicacion = u;
  IF art IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'La lectura no es de una línea abierta del trabajo en esa ubicación'; END IF;
  IF COALESCE(ArticuloBultoLectura, '') NOT IN ('', art) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El artículo leído no es el de la línea'; END IF;
  IF COALESCE(IdBultoLiquidar, 0) <> 0 THEN
    SET CantidadLectura = (SELECT SUM(bd.Cantidad) FROM Bultos_Detalle bd WHERE bd.IdBulto = IdBultoLiquidar);
    UPDATE Bultos b SET b.IdEstado = 1 WHERE b.IdBulto = IdBultoLiquidar;
    CALL erp_MueveStock(IdAlmacen, u, art, LoteLectura, P1Lectura, q2, -CantidadLectura);
    UPDATE Bultos b SET b.IdUbicacion = NULL WHERE b.IdBulto = IdBultoLiquidar;
  ELSE
    SET bp = (SELECT t.IdBultoPicking FROM Trabajos_Almacen t WHERE t.IdTrabajoAlm = IdTrabajo);
    IF bp IS NULL THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El trabajo no tiene bulto de picking'; END IF;
    CALL erp_MueveStock(IdAlmacen, u, art, LoteLectura, P1Lectura, q2, -CantidadLectura);
    INSERT INTO Bultos_Detalle (IdBulto, IdArticulo, NumLote, P1, P2, Cantidad) VALUES (bp, art, NULLIF(LoteLectura, ''), NULLIF(P1Lectura, ''), q2, CantidadLectura);
  END IF;
  UPDATE Trabajos_Almacen_Detalle d SET d.CantidadLeida = d.CantidadLeida + CantidadLectura,
    d.IdEstado = IF(d.CantidadLeida + CantidadLectura >= d.Cantidad, 3, 1), d.IdBulto = COALESCE(NULLIF(IdBultoLiquidar, 0), d.IdBulto) WHERE d.IdDoc = IdDocDetalle;
  SET TodosRecogidos = NOT EXISTS (SELECT 1 FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3);
  SET RETURN_VALUE = 1;
END //

-- The next open line of the job after IdDoc (IdDocSiguiente, 0 when none), one at CodigoUbic first when given, and its location.
CREATE OR REPLACE PROCEDURE pda_siguientes_pickingsalida(OUT RETURN_VALUE int, IN IdTrabajoAlm int, IN IdDoc int, OUT IdDocSiguiente int, INOUT CodigoUbic varchar(50))
BEGIN
  SET IdDocSiguiente = COALESCE((SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
      LEFT JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t.IdAlmacen AND u.IdUbicacion = d.IdUbicacion
      WHERE d.IdTrabajoAlm = IdTrabajoAlm AND d.IdDoc <> IdDoc AND d.IdEstado < 3
      ORDER BY u.Codigo <=> NULLIF(CodigoUbic, '') DESC, d.Orden, d.IdDoc LIMIT 1), 0);
  CALL erp_DatosLinea(NULLIF(IdDocSiguiente, 0), @a, @q, @l, @p1, @p2, CodigoUbic, @b, @cb);
  SET RETURN_VALUE = 1;
END //

-- ===== Shipping =====
-- The next package line still to load of the order's shipping job, which the machine takes.
CREATE OR REPLACE PROCEDURE pSGA_PDA_Trabajo_ProximoDetalleOrdenExpedicion(OUT RETURN_VALUE int, IN IdOrden int, IN IdMaquina varchar(50), INOUT IdTrabajo int,
    INOUT IdDocDetalle int, OUT CodBulto varchar(50), OUT CodUbicacion varchar(50), OUT IdExpedicion int, OUT IdDestinatario int)
BEGIN
  IF COALESCE(IdTrabajo, 0) = 0 THEN
    SET IdTrabajo = COALESCE((SELECT t.IdTrabajoAlm FROM Trabajos_Almacen t WHERE t.IdOrden = IdOrden AND t.IdTipoTrabajo = 6 AND t.IdEstado < 3 ORDER BY t.IdTrabajoAlm LIMIT 1), 0);
  END IF;
  IF IdTrabajo = 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'La orden no tiene expediciones pendientes'; END IF;
  UPDATE Trabajos_Almacen t SET t.IdMaquina = IdMaquina, t.IdEstado = 2 WHERE t.IdTrabajoAlm = IdTrabajo;
  SET IdDocDetalle = COALESCE((SELECT d.IdDoc FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3 AND d.IdDoc > COALESCE(IdDocDetalle, 0)
                               ORDER BY d.Orden, d.IdDoc LIMIT 1), 0);
  CALL erp_DatosLinea(NULLIF(IdDocDetalle, 0), @a, @q, @l, @p1, @p2, CodUbicacion, @b, CodBulto);
  SET IdExpedicion = COALESCE((SELECT d.IdExpedicion FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle), 0);
  SET IdDestinatario = COALESCE((SELECT d.IdDestinatario FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle), 0);
  SET RETURN_VALUE = 1;
END //

-- Loads the job's read packages at CodUbicDestino (the dock): they are shipped; the job ends with its last line.
CREATE OR REPLACE PROCEDURE PDA_Trabajo_Validar(OUT RETURN_VALUE int, IN IdTrabajo int, IN IdAlmacen int, IN CodUbicDestino varchar(50))
BEGIN
  DECLARE u int DEFAULT erp_Ubicacion(IdAlmacen, CodUbicDestino);
  CALL erp_DejaBultos(IdTrabajo, 1, IdAlmacen, u, 1);
  UPDATE Trabajos_Almacen t SET t.IdEstado = 3 WHERE t.IdTrabajoAlm = IdTrabajo AND NOT EXISTS (SELECT 1 FROM Trabajos_Almacen_Detalle d WHERE d.IdTrabajoAlm = IdTrabajo AND d.IdEstado < 3);
  SET RETURN_VALUE = 1;
END //

-- ===== Incidents =====
-- The location and package codes of what the incident is about (a package, or a job line).
CREATE OR REPLACE PROCEDURE PDA_Incidencia_Rellenar(OUT RETURN_VALUE int, IN IdBulto int, IN IdTrabajo int, IN IdDocDetalle int, IN IdOrdenCarga int,
    INOUT CodigoUbicacion varchar(50), INOUT CodigoBulto varchar(50))
BEGIN
  DECLARE b int DEFAULT COALESCE(NULLIF(IdBulto, 0), (SELECT d.IdBulto FROM Trabajos_Almacen_Detalle d WHERE d.IdDoc = IdDocDetalle));
  SET CodigoBulto = COALESCE((SELECT x.CodBulto FROM Bultos x WHERE x.IdBulto = b), '');
  SET CodigoUbicacion = COALESCE((SELECT u.Codigo FROM Bultos x JOIN Almacen_Ubicaciones u ON u.IdAlmacen = x.IdAlmacen AND u.IdUbicacion = x.IdUbicacion WHERE x.IdBulto = b),
                                 (SELECT u.Codigo FROM Trabajos_Almacen_Detalle d JOIN Trabajos_Almacen t ON t.IdTrabajoAlm = d.IdTrabajoAlm
                                  JOIN Almacen_Ubicaciones u ON u.IdAlmacen = t.IdAlmacen AND u.IdUbicacion = d.IdUbicacion WHERE d.IdDoc = IdDocDetalle), '');
  SET RETURN_VALUE = 1;
END //

CREATE OR REPLACE PROCEDURE PDA_Incidencia_Generar(OUT RETURN_VALUE int, IN IdAlmacen int, IN IdMaquina varchar(50), IN CodUbicacion varchar(50), IN CodBulto varchar(50),
    IN TipoIncidencia int, IN TipoTarea int, IN Fecha datetime, IN Hora varchar(10), IN Observaciones varchar(1000), IN Detalle varchar(1000), OUT IdIncidencia int)
BEGIN
  IF COALESCE(TipoIncidencia, 0) = 0 THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Falta el tipo de incidencia'; END IF;
  INSERT INTO Incidencias (IdAlmacen, IdMaquina, CodUbicacion, CodBulto, TipoIncidencia, TipoTarea, Fecha, Hora, Observaciones, Detalle)
  VALUES (IdAlmacen, IdMaquina, NULLIF(CodUbicacion, ''), NULLIF(CodBulto, ''), TipoIncidencia, TipoTarea, Fecha, Hora, Observaciones, Detalle);
  SET IdIncidencia = LAST_INSERT_ID();
  SET RETURN_VALUE = 1;
END //

-- ===== Consolidation =====
-- Takes a package out of its preparation: it is stored again (with its goods back at its location when DevolverMercancia).
CREATE OR REPLACE PROCEDURE PDA_Manipular_Bultos_Despreparar(OUT RETURN_VALUE int, IN IdBulto int, IN DevolverMercancia tinyint, IN IdTerminal int, IN IdEmpleado int,
    IN Completo tinyint, OUT IdTrabajo int)
BEGIN
  IF NOT EXISTS (SELECT 1 FROM Bultos b WHERE b.IdBulto = IdBulto) THEN SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Bulto no encontrado'; END IF;
  SET IdTrabajo = COALESCE((SELECT t.IdTrabajoAlm FROM Trabajos_Almacen t WHERE t.IdBultoPicking = IdBulto AND t.IdEstado < 3 ORDER BY t.IdTrabajoAlm DESC LIMIT 1), 0);
  UPDATE Trabajos_Almacen t SET t.IdBultoPicking = NULL WHERE t.IdBultoPicking = IdBulto AND t.IdEstado < 3;
  UPDATE Bultos b SET b.IdEstado = 2 WHERE b.IdBulto = IdBulto;
  SET RETURN_VALUE = 1;
END //

-- Moves the whole source package (Completo) or the contents read on the terminal into the destination package; with
-- Validar the reads are done with.
CREATE OR REPLACE PROCEDURE PDA_Manipular_Bultos_ConsolidarRepaletizar(OUT RETURN_VALUE int, IN IdTerminal int, IN IdBultoO int, IN IdBultoD int, IN Completo tinyint,
    IN Validar tinyint, IN Repaletizacion tinyint)
BEGIN
  IF (SELECT COUNT(*) FROM Bultos b WHERE b.IdBulto IN (IdBultoO, IdBultoD)) < 2 OR IdBultoO = IdBultoD THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Bultos no válidos'; END IF;
  IF Completo THEN
    DELETE FROM Terminal_Consolidar_Bultos WHERE Terminal_Consolidar_Bultos.IdTerminal = IdTerminal AND Terminal_Consolidar_Bultos.IdBultoOrigen = IdBultoO;
    INSERT INTO Terminal_Consolidar_Bultos (IdTerminal, IdBultoOrigen, IdArticulo, NumLote, P1, P2, Cantidad)
    SELECT IdTerminal, IdBultoO, d.IdArticulo, d.NumLote, d.P1, d.P2, d.Cantidad FROM Bultos_Detalle d WHERE d.IdBulto = IdBultoO;
  END IF;
  IF Validar THEN
    INSERT INTO Bultos_Detalle (IdBulto, IdArticulo, NumLote, P1, P2, Cantidad)
    SELECT IdBultoD, r.IdArticulo, r.NumLote, r.P1, r.P2, r.Cantidad FROM Terminal_Consolidar_Bultos r WHERE r.IdTerminal = IdTerminal AND r.IdBultoOrigen = IdBultoO;
    UPDATE Bultos_Detalle d JOIN (SELECT r.IdArticulo, r.NumLote, r.P1, r.P2, SUM(r.Cantidad) AS Cantidad FROM Terminal_Consolidar_Bultos r
                                  WHERE r.IdTerminal = IdTerminal AND r.IdBultoOrigen = IdBultoO GROUP BY r.IdArticulo, r.NumLote, r.P1, r.P2) m
      ON m.IdArticulo = d.IdArticulo AND m.NumLote <=> d.NumLote AND m.P1 <=> d.P1 AND m.P2 <=> d.P2
    SET d.Cantidad = d.Cantidad - m.Cantidad WHERE d.IdBulto = IdBultoO;
    DELETE FROM Bultos_Detalle WHERE Bultos_Detalle.IdBulto = IdBultoO AND Bultos_Detalle.Cantidad <= 0;
    -- The stock moves between the packages' locations.
    INSERT INTO Articulos_Stock_Ubicaciones (IdAlmacen, IdUbicacion, IdArticulo, NumLote, P1, P2, Stock)
    SELECT b.IdAlmacen, b.IdUbicacion, r.IdArticulo, COALESCE(r.NumLote, ''), COALESCE(r.P1, ''), COALESCE(r.P2, ''), x.Signo * r.Cantidad
    FROM Terminal_Consolidar_Bultos r JOIN (SELECT IdBultoO AS IdBulto, -1 AS Signo UNION ALL SELECT IdBultoD, 1) x JOIN Bultos b ON b.IdBulto = x.IdBulto
    WHERE r.IdTerminal = IdTerminal AND r.IdBultoOrigen = IdBultoO AND b.IdUbicacion IS NOT NULL
    ON DUPLICATE KEY UPDATE Stock = Articulos_Stock_Ubicaciones.Stock + VALUES(Stock);
    DELETE FROM Terminal_Consolidar_Bultos WHERE Terminal_Consolidar_Bultos.IdTerminal = IdTerminal AND Terminal_Consolidar_Bultos.IdBultoOrigen = IdBultoO;
  END IF;
  SET RETURN_VALUE = 1;
END //

-- Descriptions of the values of two stock properties (IdPropiedad 1 is P1, 2 is P2).
CREATE OR REPLACE PROCEDURE pDameDescripPropiedad_2(OUT RETURN_VALUE int, IN IdArticulo varchar(50), IN IdPropiedad int, IN ValorPropiedad varchar(50),
    IN IdPropiedad2 int, IN ValorPropiedad2 varchar(50), OUT DescripPropiedad varchar(255), OUT DescripPropiedad2 varchar(255))
BEGIN
  SET DescripPropiedad = COALESCE((SELECT v.Descrip FROM PropiedadesStock_Valores v WHERE v.IdPropiedad = CONCAT('P', IdPropiedad) AND v.Valor = ValorPropiedad), '');
  SET DescripPropiedad2 = COALESCE((SELECT v.Descrip FROM PropiedadesStock_Valores v WHERE v.IdPropiedad = CONCAT('P', IdPropiedad2) AND v.Valor = ValorPropiedad2), '');
  SET RETURN_VALUE = 1;
END //

-- The last job of a package: its id, state and machine (0, 0, '' when none).
CREATE OR REPLACE PROCEDURE PDA_Bulto_EstadoTrabajo(OUT RETURN_VALUE int, IN IdBulto int, OUT IdTrabajo int, OUT IdEstado int, OUT IdMaquina varchar(50))
BEGIN
  SET IdTrabajo = COALESCE((SELECT MAX(d.IdTrabajoAlm) FROM Trabajos_Almacen_Detalle d WHERE d.IdBulto = IdBulto), 0);
  SET IdEstado = COALESCE((SELECT t.IdEstado FROM Trabajos_Almacen t WHERE t.IdTrabajoAlm = IdTrabajo), 0);
  SET IdMaquina = COALESCE((SELECT t.IdMaquina FROM Trabajos_Almacen t WHERE t.IdTrabajoAlm = IdTrabajo), '');
  SET RETURN_VALUE = 1;
END //

-- Keeps a read of contents to move out of the source package on the session's terminal; the package must hold it.
CREATE OR REPLACE PROCEDURE PDA_Bulto_ValidaLecturaConsolidacionPropiedades(OUT RETURN_VALUE int, IN IdAlmacen int, IN IdBultoOrigen int, IN CodBarras varchar(50),
    IN IdArticulo varchar(50), IN P1 varchar(50), IN Lote varchar(50), IN Cantidad decimal(18,4), IN P2 varchar(50), OUT IdDetalle int)
BEGIN
  DECLARE t int; DECLARE e int; DECLARE a int; DECLARE m varchar(50);
  CALL erp_SesionActual(t, e, a, m);
  IF Cantidad <= 0 OR COALESCE((SELECT SUM(d.Cantidad) FROM Bultos_Detalle d WHERE d.IdBulto = IdBultoOrigen AND d.IdArticulo = IdArticulo
        AND COALESCE(d.NumLote, '') = COALESCE(Lote, '') AND COALESCE(d.P1, '') = COALESCE(P1, '') AND COALESCE(d.P2, '') = COALESCE(P2, '')), 0)
     - COALESCE((SELECT SUM(r.Cantidad) FROM Terminal_Consolidar_Bultos r WHERE r.IdTerminal = t AND r.IdBultoOrigen = IdBultoOrigen AND r.IdArticulo = IdArticulo
        AND COALESCE(r.NumLote, '') = COALESCE(Lote, '') AND COALESCE(r.P1, '') = COALESCE(P1, '') AND COALESCE(r.P2, '') = COALESCE(P2, '')), 0) < Cantidad THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'El bulto no contiene esa cantidad';
  END IF;
  INSERT INTO Terminal_Consolidar_Bultos (IdTerminal, IdBultoOrigen, IdArticulo, NumLote, P1, P2, Cantidad)
  VALUES (t, IdBultoOrigen, IdArticulo, NULLIF(Lote, ''), NULLIF(P1, ''), NULLIF(P2, ''), Cantidad);
  SET IdDetalle = LAST_INSERT_ID();
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
