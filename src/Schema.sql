-- PRIRAREN's database: the tables and the function that the library reads and writes.
CREATE TABLE dbo.tHospSettings (
    FacilityID int NOT NULL DEFAULT 0,
    Group1 nvarchar(50) NOT NULL,
    Name1 nvarchar(100) NOT NULL,
    Value1 nvarchar(1000) NULL,
    ModuleID int NOT NULL,
    UserCanEdit smallint NULL,
    Comments nvarchar(1000) NULL,
    LastUpdatedUserID int NULL,
    LastUpdatedIPAddress nvarchar(50) NULL
)
GO
CREATE TABLE dbo.tPriority (
    PriorityID int NOT NULL PRIMARY KEY,
    IsItem smallint NOT NULL,
    IsStat smallint NOT NULL,
    IsAppt smallint NOT NULL
)
GO
CREATE TABLE dbo.tModeTran (
    ModeTranID int NOT NULL PRIMARY KEY
)
GO
CREATE FUNCTION dbo.fnPRIRARENGetDate()
RETURNS datetime
AS
BEGIN
    RETURN GETDATE()
END
GO
