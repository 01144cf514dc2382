-- "System" database: CONFIG.CONN_STRING_SIST (audit log, menu tree, attached files) and CONFIG.SystemConnectionString
-- (frmPagosAfactura, Domain/EntidadBase for CORE) point here.
CREATE DATABASE System
GO
USE System
GO
-- Funciones.vb push_bitacora_, push_error_, getRespaldosBitacoraInfo_, getLastBackupBitacoraInfo_ (TIPOBITA 11 = backups).
-- ID matches 001_LicenseCore/sql/dbBITACORA.sql, which reads the same table.
CREATE TABLE dbBITACORA (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    USERBITA int NULL,
    HORABITA nvarchar(20) NULL,
    FHABITA datetime NULL,
    TIPOBITA int NULL,
    DESCBITA nvarchar(max) NULL,
    NETBITA nvarchar(100) NULL
)
GO
-- Classes/CLS_ITEMS.vb: menu tree (IDPADRE00 = parent ID, 0 at the top).
CREATE TABLE dbNIVMEN00 (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IDPADRE00 int NOT NULL DEFAULT 0,
    CLAVES00 nvarchar(20) NOT NULL,
    OPCION00 nvarchar(50) NULL,
    DESCRI00 nvarchar(255) NULL,
    ACTIVA00 bit NOT NULL DEFAULT 1,
    ACCESO00 bit NOT NULL DEFAULT 0,
    PERMIT00 int NOT NULL DEFAULT 0,
    SISTEM00 int NOT NULL DEFAULT 0
)
GO
-- Classes/CLS_ITEMS.vb (GetItemOptions_ joins TIPO01 = dbDBEXEC02.ID): file types.
CREATE TABLE dbDBEXEC02 (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    TIPO02 nvarchar(50) NULL,
    RUTA02 nvarchar(255) NULL,
    ICON02 varbinary(max) NULL
)
GO
-- Classes/CLS_ITEMS_FILE.vb (SqlCommandBuilder insert), CLS_ITEMS.vb: files attached to menu items.
CREATE TABLE dbDBFILE01 (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IDPADRE01 int NOT NULL,
    TIPO01 int NOT NULL,
    ARCHIVO01 nvarchar(255) NULL,
    DESCCT01 nvarchar(30) NULL,
    DESCLG01 nvarchar(255) NULL,
    PARAM01 nvarchar(255) NULL,
    ICONO01 varbinary(max) NULL,
    FHAALTA01 datetime NULL,
    FHAMOD01 datetime NULL,
    USRALTA01 nvarchar(50) NULL,
    USRMOD01 nvarchar(50) NULL,
    FHAFILE01 datetime NULL,
    FILELEN01 int NULL,
    FILE01 varbinary(max) NULL
)
GO
-- Forms/frmPagosAfactura.vb: accounting entries (payments against an invoice).
CREATE TABLE ePoliza (
    CveCtaContable nvarchar(30) NOT NULL,
    NumReferencia int NOT NULL,
    FolioPoliza float NULL,
    NumPoliza int NULL,
    FechaPoliza datetime NULL,
    ReferenciaMovto nvarchar(100) NULL,
    Cargo float NULL,
    Credito float NULL,
    FechaDocumento datetime NULL,
    num_Doc int NULL
)
GO
-- CORE/ClsEquipoClona.vb through Domain/EntidadBase.
CREATE TABLE tbl_PAT_Patio (
    iNumConsecutivo int IDENTITY(1,1) NOT NULL PRIMARY KEY
)
GO
CREATE TABLE tbl_PAT_EquipoClona (
    iNumConsecutivo int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    iIDPatio int NOT NULL,
    iNumEquipo int NULL,
    iTipoEquipo int NULL,
    iTipoSubEstacion int NULL,
    iMagnitud int NULL,
    fPorcentajeCu float NULL,
    fIncremento float NULL,
    mComentarios nvarchar(max) NULL,
    iIDUsuarioRegistra int NULL,
    iPosicionCol int NULL
)
GO
