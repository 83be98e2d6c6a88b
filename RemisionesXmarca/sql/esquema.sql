-- Esquema de RemisionesXmarca y de pelmeDex (MariaDB).
-- Every table and column that the program and the library read or write.
-- BasesDD.AgregaCampo quotes every value ('1' for numbers, 'yyyy-MM-dd' for dates), and the
-- inserts name only some fields, so every column not written on insert has a default (the server
-- runs in strict mode). Columns copied from a reader into a string (CopiaCampo) are NOT NULL,
-- because a NULL there cannot become a string; hours are kept as text 'HH:mm' for the same reason.
-- Load with: mysql remisiones < esquema.sql

SET NAMES utf8mb4;

-- ---------------------------------------------------------------- pelmeDex: usuarios y configuración

-- Usuario, Nombre, Codigo, Modulos and MasDatos hold ENCODE()d text (AuxiliarUsuarios).
CREATE TABLE IF NOT EXISTS usuarios (
    Id             INT NOT NULL AUTO_INCREMENT,
    Usuario        BLOB,
    Nombre         BLOB,
    Codigo         BLOB,
    Modulos        BLOB,
    MasDatos       BLOB,
    ColorFondo     INT NOT NULL DEFAULT 0,
    FondoControles INT NOT NULL DEFAULT 0,
    FormatoNormal  TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (Id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS usuariosconectados (
    Id           INT NOT NULL AUTO_INCREMENT,
    Usuario      VARCHAR(50) NOT NULL DEFAULT '',
    Conectado    TINYINT NOT NULL DEFAULT 0,
    FechaIngreso DATE NULL DEFAULT NULL,
    HoraIngreso  VARCHAR(8) NOT NULL DEFAULT '',
    FechaSalida  DATE NULL DEFAULT NULL,
    HoraSalida   VARCHAR(8) NOT NULL DEFAULT '',
    Equipo       VARCHAR(100) NOT NULL DEFAULT '',
    IP           VARCHAR(100) NOT NULL DEFAULT '',
    PRIMARY KEY (Id),
    KEY Usuario (Usuario)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Tipo: C text, N number, F/D date, B/L logical, R colour (BasesDD.IniciaDato/LeeDato/GrabaDato).
CREATE TABLE IF NOT EXISTS configuracion (
    Dato       VARCHAR(50) NOT NULL,
    Contenido  VARCHAR(255) NOT NULL DEFAULT '',
    Tipo       CHAR(1) NOT NULL DEFAULT 'C',
    Comentario VARCHAR(255) NOT NULL DEFAULT '',
    PRIMARY KEY (Dato)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Tree of the modules (TreeModulos): Acceso is the position of the module's flag in Modulos.
CREATE TABLE IF NOT EXISTS modulos (
    Modulo INT NOT NULL,
    Nivel  TINYINT NOT NULL DEFAULT 1,
    Acceso INT NOT NULL DEFAULT 0,
    Nombre VARCHAR(100) NOT NULL DEFAULT '',
    PRIMARY KEY (Modulo)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------- catálogos

CREATE TABLE IF NOT EXISTS marcas (
    Id    INT NOT NULL AUTO_INCREMENT,
    Marca VARCHAR(100) NOT NULL DEFAULT '',
    PRIMARY KEY (Id)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- No Descripcion, Partida, Producto, Cantidad or PrecioNeto here: CargarDetalle names those
-- fields of remisionesdetalle without a table in a join with productos and marcas.
-- Marca is the Id in marcas; IVA and ImpuestoAd are percentages (16 = 16 %).
CREATE TABLE IF NOT EXISTS productos (
    Clave            VARCHAR(30) NOT NULL,
    Marca            INT NULL DEFAULT NULL,
    IVA              DECIMAL(6,2) NOT NULL DEFAULT 0,
    ImpuestoAd       DECIMAL(6,2) NOT NULL DEFAULT 0,
    Servicio         TINYINT NOT NULL DEFAULT 0,
    Existencia       DECIMAL(14,3) NOT NULL DEFAULT 0,
    PorVender        DECIMAL(14,3) NOT NULL DEFAULT 0,
    PorComprar       DECIMAL(14,3) NOT NULL DEFAULT 0,
    EnArribo         DECIMAL(14,3) NOT NULL DEFAULT 0,
    Precio1          DECIMAL(14,4) NOT NULL DEFAULT 0,
    Costo            DECIMAL(14,4) NOT NULL DEFAULT 0,
    CostoProm        DECIMAL(14,4) NOT NULL DEFAULT 0,
    IdVenta          INT NOT NULL DEFAULT 0,
    CantVenta        DECIMAL(14,3) NOT NULL DEFAULT 0,
    TipoVenta        CHAR(1) NOT NULL DEFAULT '',
    UltimoMovimiento DATE NULL DEFAULT NULL,
    PRIMARY KEY (Clave)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------- ventas

-- Factura is the folio of the note within its Serie. Cliente is the client's key (edoctacli.Clave,
-- saldoscli.Clave) and Moneda the currency's Id (edoctacli.IdMoneda). Facturada is the Id in
-- facturas of the invoice that took the note, 0 when not invoiced.
CREATE TABLE IF NOT EXISTS remisiones (
    Id                 INT NOT NULL AUTO_INCREMENT,
    Serie              VARCHAR(10) NOT NULL DEFAULT '',
    Factura            INT NOT NULL DEFAULT 0,
    Cliente            VARCHAR(30) NOT NULL DEFAULT '',
    Fecha              DATE NULL DEFAULT NULL,
    Hora               VARCHAR(8) NOT NULL DEFAULT '',
    Vence              DATE NULL DEFAULT NULL,
    Nombre             VARCHAR(150) NOT NULL DEFAULT '',
    Telefono           VARCHAR(50) NOT NULL DEFAULT '',
    Domicilio          VARCHAR(150) NOT NULL DEFAULT '',
    CP                 VARCHAR(10) NOT NULL DEFAULT '',
    Colonia            VARCHAR(100) NOT NULL DEFAULT '',
    Ciudad             VARCHAR(100) NOT NULL DEFAULT '',
    Estado             VARCHAR(100) NOT NULL DEFAULT '',
    RFC                VARCHAR(20) NOT NULL DEFAULT '',
    Subtotal           DECIMAL(14,2) NOT NULL DEFAULT 0,
    IVA                DECIMAL(14,2) NOT NULL DEFAULT 0,
    ImpuestoAd         DECIMAL(14,2) NOT NULL DEFAULT 0,
    NotaF1             VARCHAR(255) NOT NULL DEFAULT '',
    NotaF2             VARCHAR(255) NOT NULL DEFAULT '',
    NotaF3             VARCHAR(255) NOT NULL DEFAULT '',
    NotaF4             VARCHAR(255) NOT NULL DEFAULT '',
    NotaF5             VARCHAR(255) NOT NULL DEFAULT '',
    Moneda             INT NOT NULL DEFAULT 1,
    Paridad            DECIMAL(12,4) NOT NULL DEFAULT 1,
    Vendedor           VARCHAR(30) NOT NULL DEFAULT '',
    Comision           DECIMAL(6,2) NOT NULL DEFAULT 0,
    Pagos              INT NOT NULL DEFAULT 0,
    FormaPago          VARCHAR(50) NOT NULL DEFAULT '',
    Usuario            VARCHAR(50) NOT NULL DEFAULT '',
    VersionPZ          VARCHAR(30) NOT NULL DEFAULT '',
    EquipoPZ           VARCHAR(25) NOT NULL DEFAULT '',
    Saldo              DECIMAL(14,2) NOT NULL DEFAULT 0,
    Cancelada          TINYINT NOT NULL DEFAULT 0,
    MotivoCancelacion  VARCHAR(255) NOT NULL DEFAULT '',
    FechaCancelacion   DATE NULL DEFAULT NULL,
    UsuarioCancelacion VARCHAR(50) NOT NULL DEFAULT '',
    Afectada           TINYINT NOT NULL DEFAULT 0,
    Facturada          INT NOT NULL DEFAULT 0,
    FolioPago          INT NOT NULL DEFAULT 0,
    PRIMARY KEY (Id),
    KEY SerieFactura (Serie, Factura)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Id is the note's Id (remisiones.Id); AutoInc is the line's own key. IdKardex and IdKardexRev
-- are the historicoalmacen rows of the sale and of its cancellation.
CREATE TABLE IF NOT EXISTS remisionesdetalle (
    AutoInc           INT NOT NULL AUTO_INCREMENT,
    Id                INT NOT NULL DEFAULT 0,
    Partida           INT NOT NULL DEFAULT 0,
    Producto          VARCHAR(30) NOT NULL DEFAULT '',
    Descripcion       VARCHAR(255) NOT NULL DEFAULT '',
    Cantidad          DECIMAL(14,3) NOT NULL DEFAULT 0,
    PrecioBruto       DECIMAL(14,4) NOT NULL DEFAULT 0,
    PrecioNeto        DECIMAL(14,4) NOT NULL DEFAULT 0,
    Nota              VARCHAR(255) NOT NULL DEFAULT '',
    Moneda            INT NOT NULL DEFAULT 1,
    IVA               DECIMAL(6,2) NOT NULL DEFAULT 0,
    ImpuestoAd        DECIMAL(6,2) NOT NULL DEFAULT 0,
    Paridad           DECIMAL(12,4) NOT NULL DEFAULT 1,
    CostoPromedio     DECIMAL(14,4) NOT NULL DEFAULT 0,
    Precio1           DECIMAL(14,4) NOT NULL DEFAULT 0,
    NotaRenglon       VARCHAR(255) NOT NULL DEFAULT '',
    ClaveAlterna      VARCHAR(30) NOT NULL DEFAULT '',
    MonedaCompra      INT NOT NULL DEFAULT 1,
    ParidadCompra     DECIMAL(12,4) NOT NULL DEFAULT 1,
    Bultos            DECIMAL(14,3) NOT NULL DEFAULT 0,
    NumeroDePrecio    INT NOT NULL DEFAULT 1,
    ImporteIVA        DECIMAL(14,4) NOT NULL DEFAULT 0,
    BaseIVA           DECIMAL(14,4) NOT NULL DEFAULT 0,
    ImporteImpuestoAd DECIMAL(14,4) NOT NULL DEFAULT 0,
    BaseImpuestoAd    DECIMAL(14,4) NOT NULL DEFAULT 0,
    Existencia        DECIMAL(14,3) NOT NULL DEFAULT 0,
    PorVender         DECIMAL(14,3) NOT NULL DEFAULT 0,
    PorComprar        DECIMAL(14,3) NOT NULL DEFAULT 0,
    EnArribo          DECIMAL(14,3) NOT NULL DEFAULT 0,
    IdKardex          INT NOT NULL DEFAULT 0,
    IdKardexRev       INT NOT NULL DEFAULT 0,
    PRIMARY KEY (AutoInc),
    KEY Id (Id, Partida)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS facturas (
    Id      INT NOT NULL AUTO_INCREMENT,
    Serie   VARCHAR(10) NOT NULL DEFAULT '',
    Factura INT NOT NULL DEFAULT 0,
    PRIMARY KEY (Id),
    KEY SerieFactura (Serie, Factura)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------- cuentas por cobrar

-- Id and Folio come from Foliaje.Foliar ("Foliote" and "Movimiento"); a charge and its payment
-- share the Folio.
CREATE TABLE IF NOT EXISTS edoctacli (
    Id            INT NOT NULL AUTO_INCREMENT,
    Folio         INT NOT NULL DEFAULT 0,
    Clave         VARCHAR(30) NOT NULL DEFAULT '',
    IdMoneda      INT NOT NULL DEFAULT 1,
    Fecha         DATE NULL DEFAULT NULL,
    Hora          VARCHAR(8) NOT NULL DEFAULT '',
    CantidadCargo DECIMAL(14,2) NOT NULL DEFAULT 0,
    CantidadPago  DECIMAL(14,2) NOT NULL DEFAULT 0,
    Concepto      VARCHAR(255) NOT NULL DEFAULT '',
    SaldoAnterior DECIMAL(14,2) NOT NULL DEFAULT 0,
    SaldoActual   DECIMAL(14,2) NOT NULL DEFAULT 0,
    Usuario       VARCHAR(50) NOT NULL DEFAULT '',
    PRIMARY KEY (Id),
    KEY ClaveMoneda (Clave, IdMoneda, Fecha)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS saldoscli (
    Id       INT NOT NULL AUTO_INCREMENT,
    Clave    VARCHAR(30) NOT NULL DEFAULT '',
    IdMoneda INT NOT NULL DEFAULT 1,
    Saldo    DECIMAL(14,2) NOT NULL DEFAULT 0,
    PRIMARY KEY (Id),
    KEY ClaveMoneda (Clave, IdMoneda)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Remision is the Id of the note (remisiones.Id); Moneda the currency's Id.
CREATE TABLE IF NOT EXISTS anexopagosctes (
    Id              INT NOT NULL AUTO_INCREMENT,
    FolioDelPago    INT NOT NULL DEFAULT 0,
    Cantidad        DECIMAL(14,2) NOT NULL DEFAULT 0,
    CantidadReal    DECIMAL(14,2) NOT NULL DEFAULT 0,
    Remision        INT NOT NULL DEFAULT 0,
    Moneda          INT NOT NULL DEFAULT 1,
    FechaReal       DATE NULL DEFAULT NULL,
    Hora            VARCHAR(8) NOT NULL DEFAULT '',
    FechaAplicacion DATE NULL DEFAULT NULL,
    PRIMARY KEY (Id),
    KEY Remision (Remision)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------- almacén

-- Tabla, Identificador and Partida point to the movement line (13 = remisionesdetalle).
CREATE TABLE IF NOT EXISTS historicoalmacen (
    Id                 INT NOT NULL AUTO_INCREMENT,
    Producto           VARCHAR(30) NOT NULL DEFAULT '',
    Fecha              DATE NULL DEFAULT NULL,
    Hora               VARCHAR(8) NOT NULL DEFAULT '',
    Entrada            DECIMAL(14,3) NOT NULL DEFAULT 0,
    Salida             DECIMAL(14,3) NOT NULL DEFAULT 0,
    ExistenciaAnterior DECIMAL(14,3) NOT NULL DEFAULT 0,
    ExistenciaActual   DECIMAL(14,3) NOT NULL DEFAULT 0,
    Precio             DECIMAL(14,4) NOT NULL DEFAULT 0,
    Costo              DECIMAL(14,4) NOT NULL DEFAULT 0,
    CostoPromedio      DECIMAL(14,4) NOT NULL DEFAULT 0,
    Usuario            VARCHAR(50) NOT NULL DEFAULT '',
    Motivo             VARCHAR(255) NOT NULL DEFAULT '',
    Tabla              INT NOT NULL DEFAULT 0,
    Identificador      INT NOT NULL DEFAULT 0,
    Partida            INT NOT NULL DEFAULT 0,
    PRIMARY KEY (Id),
    KEY Producto (Producto, Fecha)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- ---------------------------------------------------------------- folios (pelmeDex.Utils.Foliaje)

-- Counters of Foliaje.Foliar: the last number given by counter Nombre of table Tabla.
CREATE TABLE IF NOT EXISTS foliaje (
    Nombre VARCHAR(50) NOT NULL,
    Tabla  VARCHAR(64) NOT NULL,
    Folio  INT NOT NULL DEFAULT 0,
    PRIMARY KEY (Nombre, Tabla)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Sales folios reserved by Foliaje.FolioParaVentas until the document is saved; Tipo is the number
-- of the document given by the program.
CREATE TABLE IF NOT EXISTS defolios (
    Id        INT NOT NULL AUTO_INCREMENT,
    Documento VARCHAR(10) NOT NULL DEFAULT '',
    Serie     VARCHAR(10) NOT NULL DEFAULT '',
    Folio     INT NOT NULL DEFAULT 0,
    Tabla     VARCHAR(64) NOT NULL DEFAULT '',
    Tipo      INT NOT NULL DEFAULT 0,
    PRIMARY KEY (Id),
    KEY DocumentoSerie (Documento, Serie, Folio)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- The two brands that configuracion names by default (IdMarcaXfacturas 1, IdMarcaXtickets 2);
-- rename them to the real ones. Rows already there are kept.
INSERT IGNORE INTO marcas (Id, Marca) VALUES (1, 'MARCA QUE SE FACTURA'), (2, 'MARCA CON TICKET');
