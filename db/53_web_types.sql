-- Tables for the classes the web pages (001) name that the other db/ files lack (SysPrvStatusItem in 029, MTRepairItem in 022).

-- Privilege status items of a form: the field a status condition (SysPrvStatusDetail) tests.
CREATE TABLE dbo.SysPrvStatusItem (
    PrvStatusItemIdx int IDENTITY(1,1) PRIMARY KEY,
    FormListIndex int,
    Description nvarchar(1000),
    DBFieldIndex int,
    ValidFlag int
)
GO

-- Repair items (maintain type 68), keyed by RepairItemNo.
CREATE TABLE dbo.MTRepairItem (
    RepairItemNo nvarchar(200) PRIMARY KEY,
    RemberCode nvarchar(200),
    StandarCode nvarchar(200),
    RepairItemNameC nvarchar(500),
    RepairItemNameE nvarchar(500),
    DepartmentNo nvarchar(200),
    TruckType int,
    RepairHour decimal(18,4),
    UnitPrice decimal(18,4),
    ValidFlag int,
    Note nvarchar(max),
    MakingDate datetime,
    MakingPersonNo nvarchar(200)
)
GO

-- Maintain type 68 (RepairItemRec: new numbers by SB_GetNextIndex over this table and key).
SET IDENTITY_INSERT dbo.SysMT ON
INSERT INTO dbo.SysMT (MTIndex,TableName,MainNo,MainName,SubNo,SubName,ValidFlag,MTSQLLan0,OrderIdx) VALUES
    (68,'MTRepairItem','RepairItemNo','RepairItemNameC','RemberCode','RepairItemNameE',1,'Select RepairItemNo,RemberCode,RepairItemNameC,RepairItemNameE From MTRepairItem',68)
SET IDENTITY_INSERT dbo.SysMT OFF
GO
