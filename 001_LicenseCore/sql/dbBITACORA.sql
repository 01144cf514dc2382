-- dbBITACORA: audit log in the Estuder database (CONFIG.EstuderConnectionString), written by
-- LicenseCore.DataLayer.CLS_Bitacora.PushBitacora (the new Id comes back through SCOPE_IDENTITY) and
-- read by its reports, which join <CONFIG.DbPass>..dbTABPASS (ID, nombrepw) on USERBITA.
IF OBJECT_ID(N'dbo.dbBITACORA', N'U') IS NULL
CREATE TABLE dbo.dbBITACORA (
    ID       int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    USERBITA int          NULL,
    FHABITA  datetime     NULL,
    HORABITA varchar(20)  NULL,
    TIPOBITA int          NULL,
    DESCBITA varchar(max) NULL,
    NETBITA  varchar(100) NULL
);
