-- dbSatellites: products (satellites) registered in the system database (CONFIG.SystemConnectionString),
-- read and written by LicenseCore.DataLayer.CLS_SatelliteDAL. SerialKey and ExpirationDate hold
-- CLS_Encryption.Encrypt text (ExpirationDate encrypts a yyyy-MM-dd date).
IF OBJECT_ID(N'dbo.dbSatellites', N'U') IS NULL
CREATE TABLE dbo.dbSatellites (
    ProgramCode    varchar(50)   NOT NULL PRIMARY KEY,
    SerialKey      varchar(255)  NULL,
    CreationDate   datetime      NULL,
    IsActive       bit           NOT NULL DEFAULT (0),
    ExpirationDate varchar(255)  NULL,
    [Version]      varchar(50)   NULL
);
