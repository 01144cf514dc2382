-- "Password" database: CONFIG.CONN_STRING_PASS / CONFIG.PassConnectionString point here.
-- Users, positions, groups, permissions, systems, internal mail and notices, agenda, F1 help, notes, comments, FAQ/forum.
CREATE DATABASE Password
GO
USE Password
GO
-- Classes/CLS_USUARIO.vb; read by CLS_PUESTO, CLS_MENSAJE, Controls/CTRL_LISTA. Times are 'HH:mm:ss' text, DIAS 7 chars of '*'/' '.
CREATE TABLE dbTABPASS (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    INICPW nvarchar(10) NOT NULL,
    NOMBREPW nvarchar(100) NOT NULL,
    LOGIN nvarchar(50) NOT NULL,
    PASET nvarchar(255) NOT NULL,
    EMAIL nvarchar(100) NULL,
    PUESTO int NOT NULL,
    NIVEL int NOT NULL,
    DIAINI int NOT NULL,
    DIAFIN int NOT NULL,
    DIAS nvarchar(7) NOT NULL,
    HORAINI nvarchar(8) NOT NULL,
    HORAFIN nvarchar(8) NOT NULL,
    CODIGO nvarchar(20) NULL,
    IDJEFE int NOT NULL DEFAULT 0,
    USAR_EMAIL int NOT NULL DEFAULT 0,
    ADUSERGUID nvarchar(255) NULL
)
GO
-- Classes/CLS_PUESTO.vb; joined by CLS_USUARIO (a.PUESTO = c.ID).
CREATE TABLE dbTABPUESS (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CVEPUESS nvarchar(20) NOT NULL,
    DESPUESS nvarchar(100) NULL,
    NIVEL int NULL,
    DIAINI int NULL,
    DIAFIN int NULL,
    DIAS nvarchar(7) NULL,
    HORAINI nvarchar(8) NULL,
    HORAFIN nvarchar(8) NULL
)
GO
-- Classes/CLS_GROUP.vb; joined by CLS_USUARIO.
CREATE TABLE dbGROUPS (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    GROUP_NAME nvarchar(50) NOT NULL,
    GROUP_DESCRIPTION nvarchar(255) NULL,
    STATUS int NOT NULL DEFAULT 0,
    NIVEL int NULL,
    DIAINI int NULL,
    DIAFIN int NULL,
    DIAS nvarchar(7) NULL,
    HORAINI nvarchar(8) NULL,
    HORAFIN nvarchar(8) NULL,
    CREATE_DATE datetime NOT NULL DEFAULT getdate(),
    CREATE_USER int NOT NULL DEFAULT 0
)
GO
-- Classes/CLS_USUARIO.vb (written), CLS_GROUP.vb (read).
CREATE TABLE dbREL_GROUP_USER (
    GROUP_ID int NOT NULL,
    USER_ID int NOT NULL,
    STATUS int NOT NULL DEFAULT 0,
    CREATE_DATE datetime NOT NULL DEFAULT getdate(),
    CREATE_USER int NOT NULL DEFAULT 0
)
GO
-- Classes/CLS_PERMISOS.vb: one row per permission flag of a user, position or group in a system.
CREATE TABLE dbTABPERMIT (
    CVEUSER int NOT NULL,
    CVESIST int NOT NULL,
    PERMISO int NOT NULL
)
GO
CREATE TABLE dbROLPERMIT (
    CVEPUES int NOT NULL,
    CVESIST int NOT NULL,
    PERMISO int NOT NULL
)
GO
CREATE TABLE dbGROUPPERMIT (
    GROUP_ID int NOT NULL,
    CVESIST int NOT NULL,
    PERMISO int NOT NULL
)
GO
-- Classes/CLS_PERMISOS.vb (GetPermitById_, GetAllPermisosBySystem_).
CREATE TABLE dbPERMISOS (
    CVESIST int NOT NULL,
    PERMISO int NOT NULL,
    PRIMARY KEY (CVESIST, PERMISO)
)
GO
-- Classes/CLS_SISTEMA.vb (read by CLS_USUARIO and CLS_PERMISOS_COLLECTION; CVESIS99 is compared with CONFIG.CLAVE_SISTEMA).
CREATE TABLE dbSISTEM99 (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CVESIS99 nvarchar(20) NOT NULL
)
GO
-- Controls/CLS_MENSAJE.vb, CTRL_LISTA.vb, CTRL_MENSAJES.vb, Funciones.vb (CheckNewMessage_, CheckNewBanderas_).
-- MTIPO__77 'M' mail / 'A' notice; MSTATUS77 'N' new / 'O' opened.
CREATE TABLE dbMENSAJES (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    MTIPO__77 nvarchar(1) NOT NULL,
    MSTATUS77 nvarchar(1) NULL,
    MCVEDES77 int NOT NULL,
    MNOMORI77 nvarchar(100) NULL,
    MFHACAP77 datetime NULL,
    MHRACAP77 nvarchar(8) NULL,
    MSENDER77 int NULL,
    MCONFIRM77 bit NOT NULL DEFAULT 0,
    MLINEA177 nvarchar(500) NULL,
    MLINEA277 nvarchar(500) NULL,
    MLINEA377 nvarchar(500) NULL,
    MFHAINI77 datetime NULL,
    MFHAFIN77 datetime NULL
)
GO
-- Forms/Agenda.vb (SqlCommandBuilder; NOMBRE is the key in memory too).
CREATE TABLE dbAGENDA (
    NOMBRE nvarchar(50) NOT NULL PRIMARY KEY,
    DIRECCION nvarchar(50) NULL,
    CIUDAD nvarchar(25) NULL,
    TELEFONO nvarchar(13) NULL,
    FAX nvarchar(13) NULL,
    CELULAR nvarchar(13) NULL,
    COMENTARIO nvarchar(500) NULL,
    EMAIL nvarchar(200) NULL
)
GO
-- Forms/AyudaF1.vb (SqlCommandBuilder; FORMA + CONTROL is the key in memory).
CREATE TABLE dbHELP_HH (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    FORMA nvarchar(100) NOT NULL,
    CONTROL nvarchar(100) NOT NULL,
    DESCRIPCION nvarchar(250) NULL
)
GO
-- Forms/Nota.vb (SqlCommandBuilder; FORMA + CONTROL is the key in memory).
CREATE TABLE dbNOTA_NN (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    FORMA nvarchar(100) NOT NULL,
    CONTROL nvarchar(100) NOT NULL,
    DESCRIPCION nvarchar(600) NULL
)
GO
-- Forms/Comment.vb.
CREATE TABLE dbCOMMENTS (
    id int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    folio int NOT NULL,
    [user] nvarchar(10) NULL,
    fecha_alta datetime NULL,
    [comment] nvarchar(250) NULL
)
GO
-- Forms/Preguntar.vb (SqlCommandBuilder insert, FOLIO___ = last + 1), Preguntas.vb. TIPEVE__ P/S/F/C/T, STATUS__ 1 open / 2 answered.
CREATE TABLE FALLAS__ (
    FOLIO___ decimal(10,0) NOT NULL PRIMARY KEY,
    TIPEVE__ nvarchar(1) NULL,
    DESCR1__ nvarchar(255) NULL,
    DESCR2__ nvarchar(1000) NULL,
    CVESIS__ decimal(10,0) NULL,
    NOMSIS__ nvarchar(100) NULL,
    FECHA___ datetime NULL,
    HORA____ nvarchar(8) NULL,
    INICIA__ nvarchar(10) NULL,
    NOMBRE__ nvarchar(100) NULL,
    INIRES__ nvarchar(10) NULL,
    NOMRES__ nvarchar(100) NULL,
    SISREA__ decimal(10,0) NULL,
    NOMREA__ nvarchar(100) NULL,
    RESP1___ nvarchar(255) NULL,
    RESP2___ nvarchar(1000) NULL,
    STATUS__ decimal(1,0) NULL,
    FHARES__ datetime NULL,
    HRARES__ nvarchar(8) NULL
)
GO
-- Forms/frmFAQSubjects.vb (SqlCommandBuilder; the form picks id itself), Preguntar.vb, Controls/CLS_TEMA.vb.
CREATE TABLE dbTEMAS (
    id int NOT NULL PRIMARY KEY,
    DESSIS99 nvarchar(30) NOT NULL
)
GO
