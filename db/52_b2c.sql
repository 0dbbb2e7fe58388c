-- B2C tables that the other db/ files lack (025_FennozaAWB2C, 021, 032).

-- Courier numbers held in stock per courier company; B2CExpress.MakeUseStkCode gives the first unused one to an order.
CREATE TABLE dbo.B2CExprStkCode (
    StkCodeID int IDENTITY(1,1) PRIMARY KEY,
    ExpressCorpNo nvarchar(200),
    StkBarCode nvarchar(200),
    UseFlag int,
    ExpressID int,
    UseDate datetime
)
GO
