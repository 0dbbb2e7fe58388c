-- The program's stored procedures (App_*, AW_*), written from their callers (ExecProcedure helpers and
-- "exec ..." text): parameters in the order the callers bind them (by position), bodies updating the
-- totals and states of the tables they are named after. @lOPType: 0 added, 1 changed, 2 deleted.

-- Profit of an order bill: income (CreditDebitType 0) and cost (1) of its accounts per currency
-- (0 RMB, 1 USD, 2 HKD, 3 EUR) into its SvcOrderProfit row, made when missing.
CREATE PROCEDURE dbo.App_CaculateProfit @lOrderBillID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lProfitID int, @dRate decimal(18,6)
    IF NOT EXISTS (SELECT OrderBillID FROM dbo.SvcOrderBill WHERE OrderBillID = @lOrderBillID) RETURN
    SELECT @lProfitID = OrderProfitID FROM dbo.SvcOrderBill WHERE OrderBillID = @lOrderBillID
    IF ISNULL(@lProfitID, 0) <= 0 OR NOT EXISTS (SELECT OrderProfitID FROM dbo.SvcOrderProfit WHERE OrderProfitID = @lProfitID)
    BEGIN
        INSERT INTO dbo.SvcOrderProfit (OrderBillID, USDExchangeRate) VALUES (@lOrderBillID, 1)
        SET @lProfitID = @@IDENTITY
        UPDATE dbo.SvcOrderBill SET OrderProfitID = @lProfitID WHERE OrderBillID = @lOrderBillID
    END
    UPDATE dbo.SvcOrderProfit SET
        IncomeRMB = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 0), 0),
        CostRMB = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 0), 0),
        IncomeUSD = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 1), 0),
        CostUSD = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 1), 0),
        IncomeHKD = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 2), 0),
        CostHKD = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 2), 0),
        IncomeEUR = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 3), 0),
        CostEUR = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 3), 0),
        HBLCount = (SELECT COUNT(*) FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0),
        OrderBillID = @lOrderBillID
     WHERE OrderProfitID = @lProfitID
    SELECT @dRate = ISNULL(NULLIF(USDExchangeRate, 0), 1) FROM dbo.SvcOrderProfit WHERE OrderProfitID = @lProfitID
    UPDATE dbo.SvcOrderProfit SET TotalProfit = IncomeRMB - CostRMB + (IncomeUSD - CostUSD) * @dRate WHERE OrderProfitID = @lProfitID
END
GO

-- Settled and open amounts of an order bill's accounts (OverFlag 1 settled) into its SvcOrderProfit row.
CREATE PROCEDURE dbo.App_CaculateDetail @lOrderBillID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lProfitID int
    SELECT @lProfitID = OrderProfitID FROM dbo.SvcOrderBill WHERE OrderBillID = @lOrderBillID
    IF ISNULL(@lProfitID, 0) <= 0 RETURN
    UPDATE dbo.SvcOrderProfit SET
        IncomeRMBAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 0 AND OverFlag = 1), 0),
        CostRMBAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 0 AND OverFlag = 1), 0),
        IncomeUSDAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 1 AND OverFlag = 1), 0),
        CostUSDAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 1 AND OverFlag = 1), 0),
        IncomeRMBUnAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 0 AND ISNULL(OverFlag, 0) = 0), 0),
        CostRMBUnAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 0 AND ISNULL(OverFlag, 0) = 0), 0),
        IncomeUSDUnAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 0 AND CurrencyType = 1 AND ISNULL(OverFlag, 0) = 0), 0),
        CostUSDUnAccOver = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE OrderBillID = @lOrderBillID AND CreditDebitType = 1 AND CurrencyType = 1 AND ISNULL(OverFlag, 0) = 0), 0)
     WHERE OrderProfitID = @lProfitID
END
GO

-- Cargo of an order bill (sea): pieces, weight, volume of its house bills into the order, and its
-- containers (count by size, numbers, seals, weight) into its SvcOrderSea row.
CREATE PROCEDURE dbo.App_CaculateOBLSea @lOrderBillID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lSeaID int, @lConID int, @strCons nvarchar(max), @strSeals nvarchar(max), @strCode nvarchar(200), @strSeal nvarchar(200)
    UPDATE dbo.SvcOrderBill SET
        PreQty = ISNULL((SELECT SUM(PreQty) FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0), 0),
        PreWT = ISNULL((SELECT SUM(PreWT) FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0), 0),
        PreVol = ISNULL((SELECT SUM(PreVol) FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0), 0),
        PreFeeWeightCount = ISNULL((SELECT SUM(PreFeeWeightCount) FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0), 0)
     WHERE OrderBillID = @lOrderBillID AND EXISTS (SELECT HBillID FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID)
    SELECT @lSeaID = OrderSeaID FROM dbo.SvcOrderBill WHERE OrderBillID = @lOrderBillID
    IF ISNULL(@lSeaID, 0) <= 0 RETURN
    SET @strCons = ''
    SET @strSeals = ''
    SELECT @lConID = MIN(ConBillID) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID
    WHILE @lConID IS NOT NULL
    BEGIN
        SELECT @strCode = ISNULL(ContainerCode, ''), @strSeal = ISNULL(SealCode, '') FROM dbo.SvcConBill WHERE ConBillID = @lConID
        IF LEN(@strCode) > 0 SET @strCons = @strCons + CASE WHEN LEN(@strCons) > 0 THEN ',' ELSE '' END + @strCode
        IF LEN(@strSeal) > 0 SET @strSeals = @strSeals + CASE WHEN LEN(@strSeals) > 0 THEN ',' ELSE '' END + @strSeal
        SELECT @lConID = MIN(ConBillID) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID AND ConBillID > @lConID
    END
    UPDATE dbo.SvcOrderSea SET
        ContainerCount = (SELECT COUNT(*) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID),
        Con20GPCount = (SELECT COUNT(*) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID AND ContainerTypeNo LIKE '20%'),
        Con40GPCount = (SELECT COUNT(*) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID AND ContainerTypeNo LIKE '40GP%'),
        Con40HCCount = (SELECT COUNT(*) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID AND ContainerTypeNo LIKE '40H%'),
        ConWTCount = ISNULL((SELECT SUM(ConWt) FROM dbo.SvcConBill WHERE OrderBillID = @lOrderBillID), 0),
        AllContainerCode = @strCons, AllSealCode = @strSeals
     WHERE OrderSeaID = @lSeaID
END
GO

-- A house bill moved between order bills: the cargo totals of the old order (@lOrderBillID) and of the
-- house bill's current order are summed again from their house bills.
CREATE PROCEDURE dbo.App_FMSOBLSea @lOrderBillID int, @lHBillID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lNewID int, @lID int, @lRound int
    SELECT @lNewID = OrderBillID FROM dbo.SvcHBill WHERE HBillID = @lHBillID
    SET @lRound = 1
    WHILE @lRound <= 2
    BEGIN
        IF @lRound = 1 SET @lID = @lOrderBillID ELSE SET @lID = @lNewID
        IF ISNULL(@lID, 0) > 0 AND (@lRound = 1 OR ISNULL(@lNewID, 0) <> ISNULL(@lOrderBillID, 0))
            UPDATE dbo.SvcOrderBill SET
                PreQty = ISNULL((SELECT SUM(PreQty) FROM dbo.SvcHBill WHERE OrderBillID = @lID AND ISNULL(DeleteFlag, 0) = 0), 0),
                PreWT = ISNULL((SELECT SUM(PreWT) FROM dbo.SvcHBill WHERE OrderBillID = @lID AND ISNULL(DeleteFlag, 0) = 0), 0),
                PreVol = ISNULL((SELECT SUM(PreVol) FROM dbo.SvcHBill WHERE OrderBillID = @lID AND ISNULL(DeleteFlag, 0) = 0), 0),
                PreFeeWeightCount = ISNULL((SELECT SUM(PreFeeWeightCount) FROM dbo.SvcHBill WHERE OrderBillID = @lID AND ISNULL(DeleteFlag, 0) = 0), 0)
             WHERE OrderBillID = @lID
        SET @lRound = @lRound + 1
    END
END
GO

-- Totals of a truck bill from its truck items.
CREATE PROCEDURE dbo.App_CaculateTruck @lMainID int, @lOPType int = 0 AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2 RETURN
    UPDATE dbo.SvcTruckBill SET
        TrkQtyCount = ISNULL((SELECT SUM(TrkItemQty) FROM dbo.SvcTrkItem WHERE TruckBillID = @lMainID), 0),
        TrkWeightCount = ISNULL((SELECT SUM(TrkItemTolWt) FROM dbo.SvcTrkItem WHERE TruckBillID = @lMainID), 0),
        TrkVolumnCount = ISNULL((SELECT SUM(TrkItemTolVol) FROM dbo.SvcTrkItem WHERE TruckBillID = @lMainID), 0)
     WHERE TruckBillID = @lMainID AND EXISTS (SELECT TrkItemID FROM dbo.SvcTrkItem WHERE TruckBillID = @lMainID)
END
GO

-- A schedule's CFS cut-off: the earliest stock cut date of its CFS rows.
CREATE PROCEDURE dbo.App_CaculateVslSchedule @lScheduleIndex int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.VslSchedule SET
        CFSOverDate = (SELECT MIN(StockCutDate) FROM dbo.VslScheduleCFS WHERE ScheduleIndex = @lScheduleIndex),
        ScheduleCFSID = (SELECT MIN(ScheduleCFSID) FROM dbo.VslScheduleCFS WHERE ScheduleIndex = @lScheduleIndex)
     WHERE ScheduleIndex = @lScheduleIndex
END
GO

-- After an operation step (@lOPIdx) of an order's operation record is completed: the order bill records the
-- step reached and the time.
CREATE PROCEDURE dbo.App_OprateMBL @lMainID int, @lOrderBillID int, @lOPIdx int AS
BEGIN
    SET NOCOUNT ON
    IF ISNULL(@lOrderBillID, 0) <= 0
        SELECT @lOrderBillID = OrderBillID FROM dbo.SvcOrderBill WHERE OrderOperateID = @lMainID
    UPDATE dbo.SvcOrderBill SET OperateType = @lOPIdx, LatestDate = GETDATE()
     WHERE OrderBillID = @lOrderBillID AND ISNULL(OperateType, 0) < @lOPIdx
END
GO

-- A container of an order was added/changed/deleted: the order's container count by size.
CREATE PROCEDURE dbo.App_PrcContainer @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOrderBillID int, @lSeaID int
    SELECT @lOrderBillID = OrderBillID FROM dbo.SvcOrderContainer WHERE OrderContainerID = @lMainID
    IF ISNULL(@lOrderBillID, 0) <= 0 RETURN
    SELECT @lSeaID = OrderSeaID FROM dbo.SvcOrderBill WHERE OrderBillID = @lOrderBillID
    UPDATE dbo.SvcOrderSea SET
        ContainerCount = ISNULL((SELECT SUM(ContainerCount) FROM dbo.SvcOrderContainer WHERE OrderBillID = @lOrderBillID), 0),
        Con20GPCount = ISNULL((SELECT SUM(ContainerCount) FROM dbo.SvcOrderContainer WHERE OrderBillID = @lOrderBillID AND ContainerTypeNo LIKE '20%'), 0),
        Con40GPCount = ISNULL((SELECT SUM(ContainerCount) FROM dbo.SvcOrderContainer WHERE OrderBillID = @lOrderBillID AND ContainerTypeNo LIKE '40GP%'), 0),
        Con40HCCount = ISNULL((SELECT SUM(ContainerCount) FROM dbo.SvcOrderContainer WHERE OrderBillID = @lOrderBillID AND ContainerTypeNo LIKE '40H%'), 0)
     WHERE OrderSeaID = @lSeaID
END
GO

-- Container bill (LCL): its totals from its cargo details; deleting it frees its details.
CREATE PROCEDURE dbo.App_PrcConBill @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2
    BEGIN
        UPDATE dbo.SvcConDetail SET ConBillID = -1 WHERE ConBillID = @lMainID
        RETURN
    END
    UPDATE dbo.SvcConBill SET
        TotalQty = ISNULL((SELECT SUM(ConQty) FROM dbo.SvcConDetail WHERE ConBillID = @lMainID), 0),
        TotalWt = ISNULL((SELECT SUM(ConWt) FROM dbo.SvcConDetail WHERE ConBillID = @lMainID), 0),
        TotalVol = ISNULL((SELECT SUM(ConVol) FROM dbo.SvcConDetail WHERE ConBillID = @lMainID), 0)
     WHERE ConBillID = @lMainID AND EXISTS (SELECT ConDetailID FROM dbo.SvcConDetail WHERE ConBillID = @lMainID)
END
GO

-- A new account of a sea order: its total from its fees, then the order's profit.
CREATE PROCEDURE dbo.App_PrcMakeAcc @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOrderBillID int
    UPDATE dbo.SvcAccount SET TotalFeeAmount = (SELECT SUM(FeeAmount) FROM dbo.SvcOrderFee WHERE AccountID = @lMainID)
     WHERE AccountID = @lMainID AND EXISTS (SELECT OrderFeeID FROM dbo.SvcOrderFee WHERE AccountID = @lMainID)
    SELECT @lOrderBillID = OrderBillID FROM dbo.SvcAccount WHERE AccountID = @lMainID
    IF ISNULL(@lOrderBillID, 0) > 0 EXEC dbo.App_CaculateProfit @lOrderBillID
END
GO

-- An invoice: its total and tax from the accounts on it.
CREATE PROCEDURE dbo.App_PrcMakeInvo @lMainID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.SvcInvoice SET
        TotalFeeAmount = ISNULL((SELECT SUM(TotalFeeAmount) FROM dbo.SvcAccount WHERE InvoID = @lMainID), 0),
        TotalTaxAmount = ISNULL((SELECT SUM(TotalTaxAmount) FROM dbo.SvcAccount WHERE InvoID = @lMainID), 0)
     WHERE InvoiceID = @lMainID
END
GO

-- A master bill made for an order bill: its house bills take the order's master code, vessel and voyage,
-- and the order's cargo totals are summed from them.
CREATE PROCEDURE dbo.App_PrcMakeMBL @lMainID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.SvcHBill SET
        VessleName = (SELECT VessleName FROM dbo.SvcOrderBill WHERE OrderBillID = @lMainID),
        Voyage = (SELECT Voyage FROM dbo.SvcOrderBill WHERE OrderBillID = @lMainID)
     WHERE OrderBillID = @lMainID
    EXEC dbo.App_FMSOBLSea @lMainID, 0
END
GO

-- A house bill added to (0) or taken from (1) its order bill: the order's totals again.
CREATE PROCEDURE dbo.App_PrcMBLAddHBL @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOrderBillID int
    SELECT @lOrderBillID = OrderBillID FROM dbo.SvcHBill WHERE HBillID = @lMainID
    IF @lOPType = 1 UPDATE dbo.SvcHBill SET OrderBillID = -1 WHERE HBillID = @lMainID AND ISNULL(DeleteFlag, 0) <> 0
    EXEC dbo.App_FMSOBLSea @lOrderBillID, @lMainID
END
GO

-- A container yard in/out record: the out side takes the in side's container data when it is still empty.
CREATE PROCEDURE dbo.App_PrcConYInOut @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2 RETURN
    UPDATE dbo.ConYInOut SET OutSealCode = SealCode WHERE ConYInOutID = @lMainID AND LEN(ISNULL(OutSealCode, '')) = 0
    UPDATE dbo.ConYInOut SET OutCustomerNo = CustomerNo WHERE ConYInOutID = @lMainID AND LEN(ISNULL(OutCustomerNo, '')) = 0
END
GO

-- Check of an order bill: cargo totals from its house bills, and its status raised to the lowest of theirs.
CREATE PROCEDURE dbo.AW_SvcChkMBL @lOBLID int, @lOPType int = 0 AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lStatus int
    EXEC dbo.App_FMSOBLSea @lOBLID, 0
    SELECT @lStatus = MIN(ISNULL(StatusHBillType, 0)) FROM dbo.SvcHBill WHERE OrderBillID = @lOBLID AND ISNULL(DeleteFlag, 0) = 0
    IF @lStatus IS NOT NULL
        UPDATE dbo.SvcOrderBill SET StatusOrderBillType = @lStatus WHERE OrderBillID = @lOBLID AND ISNULL(StatusOrderBillType, 0) < @lStatus
END
GO

-- Check of a house bill: its cargo totals from its quantity row, then its order bill.
CREATE PROCEDURE dbo.AW_SvcChkHBL @lHBLID int, @lOPType int = 0 AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOrderBillID int
    UPDATE dbo.SvcHBill SET
        PreQty = (SELECT QuantityCount FROM dbo.SvcOrderQuantity WHERE OrderQuantityID = SvcHBill.OrderQuantityID),
        PreWT = (SELECT WeightCount FROM dbo.SvcOrderQuantity WHERE OrderQuantityID = SvcHBill.OrderQuantityID),
        PreVol = (SELECT VolumnCount FROM dbo.SvcOrderQuantity WHERE OrderQuantityID = SvcHBill.OrderQuantityID),
        PreFeeWeightCount = (SELECT FeeWeightCount FROM dbo.SvcOrderQuantity WHERE OrderQuantityID = SvcHBill.OrderQuantityID)
     WHERE HBillID = @lHBLID AND OrderQuantityID > 0
    SELECT @lOrderBillID = OrderBillID FROM dbo.SvcHBill WHERE HBillID = @lHBLID
    IF ISNULL(@lOrderBillID, 0) > 0 EXEC dbo.App_FMSOBLSea @lOrderBillID, @lHBLID
END
GO

-- After an order bill operation (1 lock, 2 sign off, 3 status, 4 fee lock): its house bills follow.
CREATE PROCEDURE dbo.AW_SvcOverMBL @lOBLID int, @lOPType int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 1
        UPDATE dbo.SvcHBill SET HBLCloseFlag = (SELECT MBLCloseFlag FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID),
                                HBLCloseDate = (SELECT MBLCloseDate FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID)
         WHERE OrderBillID = @lOBLID
    IF @lOPType = 2
        UPDATE dbo.SvcHBill SET HBLOverFlag = (SELECT OverFlag FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID),
                                HBLOverDate = (SELECT OverDate FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID),
                                HBLOverPersonNo = (SELECT OverPersonNo FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID)
         WHERE OrderBillID = @lOBLID
    IF @lOPType = 3
        UPDATE dbo.SvcHBill SET StatusHBillType = (SELECT StatusOrderBillType FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID)
         WHERE OrderBillID = @lOBLID AND ISNULL(StatusHBillType, 0) < (SELECT ISNULL(StatusOrderBillType, 0) FROM dbo.SvcOrderBill WHERE OrderBillID = @lOBLID)
END
GO

-- After a house bill operation: its order bill is signed off (2) once all its house bills are, and its
-- status (3) follows the lowest of them.
CREATE PROCEDURE dbo.AW_SvcOverHBL @lHBLID int, @lOPType int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOrderBillID int, @lStatus int
    SELECT @lOrderBillID = OrderBillID FROM dbo.SvcHBill WHERE HBillID = @lHBLID
    IF ISNULL(@lOrderBillID, 0) <= 0 RETURN
    IF @lOPType = 2 AND NOT EXISTS (SELECT HBillID FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0 AND ISNULL(HBLOverFlag, 0) = 0)
        UPDATE dbo.SvcOrderBill SET OverFlag = 1, OverDate = GETDATE() WHERE OrderBillID = @lOrderBillID AND ISNULL(OverFlag, 0) = 0
    IF @lOPType = 3
    BEGIN
        SELECT @lStatus = MIN(ISNULL(StatusHBillType, 0)) FROM dbo.SvcHBill WHERE OrderBillID = @lOrderBillID AND ISNULL(DeleteFlag, 0) = 0
        UPDATE dbo.SvcOrderBill SET StatusOrderBillType = @lStatus WHERE OrderBillID = @lOrderBillID AND ISNULL(StatusOrderBillType, 0) < @lStatus
    END
END
GO

-- A stock cargo detail (揽货) changed: the stock row of its order takes the detail totals.
CREATE PROCEDURE dbo.AW_SvcChkStkCargoDtl @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lHBillID int
    SELECT @lHBillID = HBillID FROM dbo.StkCargoDetail WHERE CargoDetailID = @lMainID
    IF ISNULL(@lHBillID, 0) <= 0 RETURN
    UPDATE dbo.SvcOrderQuantity SET
        QuantityCount = ISNULL((SELECT SUM(StkSubQuantity) FROM dbo.StkCargoDetail WHERE HBillID = @lHBillID), 0),
        WeightCount = ISNULL((SELECT SUM(StkSubWeight) FROM dbo.StkCargoDetail WHERE HBillID = @lHBillID), 0),
        VolumnCount = ISNULL((SELECT SUM(StkSubVolumn) FROM dbo.StkCargoDetail WHERE HBillID = @lHBillID), 0)
     WHERE OrderQuantityID = (SELECT OrderSubQtyID FROM dbo.SvcHBill WHERE HBillID = @lHBillID)
END
GO

-- Goods receipt (收货单): its totals from its items.
CREATE PROCEDURE dbo.AW_SvcChkStkInMain @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2 RETURN
    UPDATE dbo.StkInMain SET
        StkSubQuantity = ISNULL((SELECT SUM(ItQuantity) FROM dbo.StkInItem WHERE StkInMainID = @lMainID), 0),
        StkSubWeight = ISNULL((SELECT SUM(ItWeight) FROM dbo.StkInItem WHERE StkInMainID = @lMainID), 0),
        StkSubVolumn = ISNULL((SELECT SUM(ItVolumn) FROM dbo.StkInItem WHERE StkInMainID = @lMainID), 0),
        StkSubNetWeight = ISNULL((SELECT SUM(ItNetWt) FROM dbo.StkInItem WHERE StkInMainID = @lMainID), 0)
     WHERE StkInMainID = @lMainID AND EXISTS (SELECT StkInItemID FROM dbo.StkInItem WHERE StkInMainID = @lMainID)
END
GO

-- A goods receipt item: the totals of its receipt.
CREATE PROCEDURE dbo.AW_SvcChkStkInItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lInMainID int
    SELECT @lInMainID = StkInMainID FROM dbo.StkInItem WHERE StkInItemID = @lMainID
    IF ISNULL(@lInMainID, 0) > 0 EXEC dbo.AW_SvcChkStkInMain 1, @lInMainID
END
GO

-- Delivery (交货单): its totals from its items.
CREATE PROCEDURE dbo.AW_SvcChkStkOutMain @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2 RETURN
    UPDATE dbo.StkOutMain SET
        StkOutQuantity = ISNULL((SELECT SUM(ItQuantity) FROM dbo.StkOutItem WHERE StkOutMainID = @lMainID), 0),
        StkOutWeight = ISNULL((SELECT SUM(ItWeight) FROM dbo.StkOutItem WHERE StkOutMainID = @lMainID), 0),
        StkOutVolumn = ISNULL((SELECT SUM(ItVolumn) FROM dbo.StkOutItem WHERE StkOutMainID = @lMainID), 0),
        StkOutNetWeight = ISNULL((SELECT SUM(ItNetWt) FROM dbo.StkOutItem WHERE StkOutMainID = @lMainID), 0)
     WHERE StkOutMainID = @lMainID AND EXISTS (SELECT StkOutItemID FROM dbo.StkOutItem WHERE StkOutMainID = @lMainID)
END
GO

-- A delivery item: the totals of its delivery.
CREATE PROCEDURE dbo.AW_SvcChkStkOutItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOutMainID int
    SELECT @lOutMainID = StkOutMainID FROM dbo.StkOutItem WHERE StkOutItemID = @lMainID
    IF ISNULL(@lOutMainID, 0) > 0 EXEC dbo.AW_SvcChkStkOutMain 1, @lOutMainID
END
GO

-- A truck item: the totals of its truck bill.
CREATE PROCEDURE dbo.AW_SvcTrkItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lTruckBillID int
    SELECT @lTruckBillID = TruckBillID FROM dbo.SvcTrkItem WHERE TrkItemID = @lMainID
    IF ISNULL(@lTruckBillID, 0) <= 0 SET @lTruckBillID = @lMainID
    EXEC dbo.App_CaculateTruck @lTruckBillID, 1
END
GO

-- Expected payment date of an account: its making date plus its payment days, when they are set.
CREATE PROCEDURE dbo.AW_CheckEstimatePayDate @lMainID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.SvcAccount SET EstimatePayDate = DATEADD(day, PayDayCount, MakingDate)
     WHERE AccountID = @lMainID AND ISNULL(PayDayCount, 0) > 0 AND MakingDate IS NOT NULL
END
GO

-- Warehouse receipt: pieces, packages, weight, volume, pallets and shipped pieces from its items.
CREATE PROCEDURE dbo.AW_WMSInMain @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2 RETURN
    UPDATE dbo.WMSInMain SET
        InMainQty = ISNULL((SELECT SUM(InItemQty) FROM dbo.WMSInItem WHERE InMainID = @lMainID), 0),
        InMainPkgQty = ISNULL((SELECT SUM(InPackageQty) FROM dbo.WMSInItem WHERE InMainID = @lMainID), 0),
        InMainWT = ISNULL((SELECT SUM(InItemTolWt) FROM dbo.WMSInItem WHERE InMainID = @lMainID), 0),
        InMainVol = ISNULL((SELECT SUM(InItemTolVol) FROM dbo.WMSInItem WHERE InMainID = @lMainID), 0),
        InMainOutQty = ISNULL((SELECT SUM(InItemOutQty) FROM dbo.WMSInItem WHERE InMainID = @lMainID), 0),
        InMainPalletCount = (SELECT COUNT(*) FROM dbo.WMSPallet WHERE InMainID = @lMainID)
     WHERE InMainID = @lMainID
END
GO

-- Receipt items: 3 = the items of receipt @lMainID take its order and house bill; else the item's
-- receipt totals.
CREATE PROCEDURE dbo.AW_WMSInItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lInMainID int
    IF @lOPType = 3
    BEGIN
        UPDATE dbo.WMSInItem SET OrderBillID = (SELECT OrderBillID FROM dbo.WMSInMain WHERE InMainID = @lMainID),
                                 HBillID = (SELECT HBillID FROM dbo.WMSInMain WHERE InMainID = @lMainID)
         WHERE InMainID = @lMainID
        RETURN
    END
    SELECT @lInMainID = InMainID FROM dbo.WMSInItem WHERE InItemID = @lMainID
    IF ISNULL(@lInMainID, 0) > 0 EXEC dbo.AW_WMSInMain 1, @lInMainID
END
GO

-- Warehouse delivery: pieces, packages, weight, volume from its items; its receipt items' shipped pieces.
CREATE PROCEDURE dbo.AW_WMSOutMain @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.WMSInItem SET InItemOutQty = ISNULL((SELECT SUM(OutItemQty) FROM dbo.WMSOutItem WHERE WMSOutItem.InItemID = WMSInItem.InItemID), 0)
     WHERE InItemID IN (SELECT InItemID FROM dbo.WMSOutItem WHERE OutMainID = @lMainID)
    IF @lOPType = 2 RETURN
    UPDATE dbo.WMSOutMain SET
        OutMainQuantity = ISNULL((SELECT SUM(OutItemQty) FROM dbo.WMSOutItem WHERE OutMainID = @lMainID), 0),
        OutMainPkgQty = ISNULL((SELECT SUM(OutPackageQty) FROM dbo.WMSOutItem WHERE OutMainID = @lMainID), 0),
        OutMainWT = ISNULL((SELECT SUM(OutItemTolWt) FROM dbo.WMSOutItem WHERE OutMainID = @lMainID), 0),
        OutMainVol = ISNULL((SELECT SUM(OutItemTolVol) FROM dbo.WMSOutItem WHERE OutMainID = @lMainID), 0)
     WHERE OutMainID = @lMainID
END
GO

-- A delivery item: its receipt item's shipped pieces, its delivery's totals.
CREATE PROCEDURE dbo.AW_WMSOutItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOutMainID int, @lInItemID int
    SELECT @lOutMainID = OutMainID, @lInItemID = InItemID FROM dbo.WMSOutItem WHERE OutItemID = @lMainID
    IF ISNULL(@lOutMainID, 0) > 0 EXEC dbo.AW_WMSOutMain 1, @lOutMainID
END
GO

-- A pallet: its pieces, packages and cargo list from its lines; its receipt's pallet count.
CREATE PROCEDURE dbo.AW_WMSPallet @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lInMainID int
    UPDATE dbo.WMSPallet SET
        PalletPcsQty = ISNULL((SELECT SUM(PalletInCount) FROM dbo.WMSPalletDtl WHERE PalletID = @lMainID), 0),
        PalletPkgQty = ISNULL((SELECT SUM(PackageQty) FROM dbo.WMSPalletDtl WHERE PalletID = @lMainID), 0),
        OutPcsQty = ISNULL((SELECT SUM(OutPcsQty) FROM dbo.WMSPalletDtl WHERE PalletID = @lMainID), 0),
        OutPkgQty = ISNULL((SELECT SUM(OutPkgQty) FROM dbo.WMSPalletDtl WHERE PalletID = @lMainID), 0)
     WHERE PalletID = @lMainID
    SELECT @lInMainID = InMainID FROM dbo.WMSPallet WHERE PalletID = @lMainID
    IF ISNULL(@lInMainID, 0) > 0
        UPDATE dbo.WMSInMain SET InMainPalletCount = (SELECT COUNT(*) FROM dbo.WMSPallet WHERE InMainID = @lInMainID) WHERE InMainID = @lInMainID
END
GO

-- A pallet line: the totals of its pallet.
CREATE PROCEDURE dbo.AW_WMSPalletDtl @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lPalletID int
    SELECT @lPalletID = PalletID FROM dbo.WMSPalletDtl WHERE PalletDtlID = @lMainID
    IF ISNULL(@lPalletID, 0) > 0 EXEC dbo.AW_WMSPallet 1, @lPalletID
END
GO

-- An outbound plan line: its plan's pieces, packages, weight, volume.
CREATE PROCEDURE dbo.AW_WMSOutPreItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lPreMainID int
    SELECT @lPreMainID = OutPreMainID FROM dbo.WMSOutPreItem WHERE OutPreItemID = @lMainID
    IF ISNULL(@lPreMainID, 0) <= 0 RETURN
    UPDATE dbo.WMSOutPreMain SET
        OutPreMainQuantity = ISNULL((SELECT SUM(OutPreItemQty) FROM dbo.WMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0),
        OutPreMainPkgQty = ISNULL((SELECT SUM(OutPrePackageQty) FROM dbo.WMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0),
        OutPreMainWT = ISNULL((SELECT SUM(OutPreItemTolWt) FROM dbo.WMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0),
        OutPreMainVol = ISNULL((SELECT SUM(OutPreItemTolVol) FROM dbo.WMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0)
     WHERE OutPreMainID = @lPreMainID
END
GO

-- An inbound plan line: its plan's pieces, packages, weight, volume.
CREATE PROCEDURE dbo.AW_WMSInPreItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lPreMainID int
    SELECT @lPreMainID = InPreMainID FROM dbo.WMSInPreItem WHERE InPreItemID = @lMainID
    IF ISNULL(@lPreMainID, 0) <= 0 RETURN
    UPDATE dbo.WMSInPreMain SET
        InPreMainQty = ISNULL((SELECT SUM(InPreItemQty) FROM dbo.WMSInPreItem WHERE InPreMainID = @lPreMainID), 0),
        InPreMainPkgQty = ISNULL((SELECT SUM(InPrePackageQty) FROM dbo.WMSInPreItem WHERE InPreMainID = @lPreMainID), 0),
        InPreMainWT = ISNULL((SELECT SUM(InPreItemTolWt) FROM dbo.WMSInPreItem WHERE InPreMainID = @lPreMainID), 0),
        InPreMainVol = ISNULL((SELECT SUM(InPreItemTolVol) FROM dbo.WMSInPreItem WHERE InPreMainID = @lPreMainID), 0)
     WHERE InPreMainID = @lPreMainID
END
GO

-- An outbound plan detail: the receipt line it draws on counts its allocated pieces, the pallet line too.
CREATE PROCEDURE dbo.AW_WMSOutPreItemDtl @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lInItemID int, @lPalletDtlID int
    SELECT @lInItemID = InItemID, @lPalletDtlID = PrePalletDtlID FROM dbo.WMSOutPreItemDtl WHERE OutPreItemDtlID = @lMainID
    IF ISNULL(@lInItemID, 0) > 0
        UPDATE dbo.WMSInItem SET InItemAllocateQty = ISNULL((SELECT SUM(PreItemDtlQty) FROM dbo.WMSOutPreItemDtl WHERE InItemID = @lInItemID), 0) WHERE InItemID = @lInItemID
    IF ISNULL(@lPalletDtlID, 0) > 0
        UPDATE dbo.WMSPalletDtl SET AllocateQty = dbo.Fun_CanOutPreItemDtlPalletQty(@lPalletDtlID) WHERE PalletDtlID = @lPalletDtlID
END
GO

-- Shipped pieces of an outbound plan line: the boxed (out box) barcode details drawn for it.
CREATE PROCEDURE dbo.AW_WMSOutPreItemOutQty @lOutPreItemID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.WMSOutPreItem SET OutPreItemOutQty = ISNULL((SELECT SUM(ISNULL(DtlOutQty, 1)) FROM dbo.WMSInItemDtl WHERE OutPreItemID = @lOutPreItemID AND ISNULL(DtlOutStatus, 0) > 0), 0)
     WHERE OutPreItemID = @lOutPreItemID
END
GO

-- Receipt/inbound plan lines of a house bill changed (@lInItemID deleted or saved): the house bill's
-- sub-quantity is summed again from its receipt items.
CREATE PROCEDURE dbo.AW_CaculateWMSType @lHBLID int, @lInItemID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lOrderBillID int
    SELECT @lOrderBillID = OrderBillID FROM dbo.SvcHBill WHERE HBillID = @lHBLID
    IF @lOrderBillID IS NOT NULL EXEC dbo.AW_CaculateSubQty @lOrderBillID, @lHBLID
END
GO

-- Received cargo of a house bill: pieces, weight and volume of its receipt items into the quantity row
-- its SvcHBill.OrderSubQtyID names.
CREATE PROCEDURE dbo.AW_CaculateSubQty @lOrderBillID int, @lHBillID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.SvcOrderQuantity SET
        QuantityCount = ISNULL((SELECT SUM(InItemQty) FROM dbo.WMSInItem WHERE HBillID = @lHBillID), 0),
        WeightCount = ISNULL((SELECT SUM(InItemTolWt) FROM dbo.WMSInItem WHERE HBillID = @lHBillID), 0),
        VolumnCount = ISNULL((SELECT SUM(InItemTolVol) FROM dbo.WMSInItem WHERE HBillID = @lHBillID), 0)
     WHERE OrderQuantityID = (SELECT OrderSubQtyID FROM dbo.SvcHBill WHERE HBillID = @lHBillID) AND OrderQuantityID > 0
END
GO

-- MMS receipt: pieces, packages, amount from its items.
CREATE PROCEDURE dbo.AW_MMSInMain @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    IF @lOPType = 2 RETURN
    UPDATE dbo.MMSInMain SET
        InMainQty = ISNULL((SELECT SUM(InItemQty) FROM dbo.MMSInItem WHERE InMainID = @lMainID), 0),
        InMainPkgQty = ISNULL((SELECT SUM(InPackageQty) FROM dbo.MMSInItem WHERE InMainID = @lMainID), 0),
        InMainAmount = ISNULL((SELECT SUM(InItemAmount) FROM dbo.MMSInItem WHERE InMainID = @lMainID), 0),
        InMainOutQty = ISNULL((SELECT SUM(InItemOutQty) FROM dbo.MMSInItem WHERE InMainID = @lMainID), 0)
     WHERE InMainID = @lMainID
END
GO

-- MMS receipt item: its receipt's totals.
CREATE PROCEDURE dbo.AW_MMSInItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lInMainID int
    SELECT @lInMainID = InMainID FROM dbo.MMSInItem WHERE InItemID = @lMainID
    IF ISNULL(@lInMainID, 0) > 0 EXEC dbo.AW_MMSInMain 1, @lInMainID
END
GO

-- MMS delivery: the shipped pieces of the receipt items it draws on.
CREATE PROCEDURE dbo.AW_MMSOutMain @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.MMSInItem SET InItemOutQty = ISNULL((SELECT SUM(OutItemQty) FROM dbo.MMSOutItem WHERE MMSOutItem.InItemID = MMSInItem.InItemID), 0)
     WHERE InItemID IN (SELECT InItemID FROM dbo.MMSOutItem WHERE OutMainID = @lMainID)
END
GO

-- MMS delivery item: shipped pieces of its receipt item.
CREATE PROCEDURE dbo.AW_MMSOutItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lInItemID int
    SELECT @lInItemID = InItemID FROM dbo.MMSOutItem WHERE OutItemID = @lMainID
    IF ISNULL(@lInItemID, 0) > 0
        UPDATE dbo.MMSInItem SET InItemOutQty = ISNULL((SELECT SUM(OutItemQty) FROM dbo.MMSOutItem WHERE InItemID = @lInItemID), 0) WHERE InItemID = @lInItemID
END
GO

-- MMS outbound plan line: its plan's pieces, packages, amount.
CREATE PROCEDURE dbo.AW_MMSOutPreItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lPreMainID int
    SELECT @lPreMainID = OutPreMainID FROM dbo.MMSOutPreItem WHERE OutPreItemID = @lMainID
    IF ISNULL(@lPreMainID, 0) <= 0 RETURN
    UPDATE dbo.MMSOutPreMain SET
        OutPreMainQuantity = ISNULL((SELECT SUM(OutPreItemQty) FROM dbo.MMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0),
        OutPreMainPkgQty = ISNULL((SELECT SUM(OutPrePackageQty) FROM dbo.MMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0),
        OutPreMainAmount = ISNULL((SELECT SUM(OutPreItemAmount) FROM dbo.MMSOutPreItem WHERE OutPreMainID = @lPreMainID), 0)
     WHERE OutPreMainID = @lPreMainID
END
GO

-- MMS inbound plan line: its plan's pieces, packages, amount.
CREATE PROCEDURE dbo.AW_MMSInPreItem @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    DECLARE @lPreMainID int
    SELECT @lPreMainID = InPreMainID FROM dbo.MMSInPreItem WHERE InPreItemID = @lMainID
    IF ISNULL(@lPreMainID, 0) <= 0 RETURN
    UPDATE dbo.MMSInPreMain SET
        InPreMainQty = ISNULL((SELECT SUM(InPreItemQty) FROM dbo.MMSInPreItem WHERE InPreMainID = @lPreMainID), 0),
        InPreMainPkgQty = ISNULL((SELECT SUM(InPrePackageQty) FROM dbo.MMSInPreItem WHERE InPreMainID = @lPreMainID), 0),
        InPreMainAmount = ISNULL((SELECT SUM(InPreItemAmount) FROM dbo.MMSInPreItem WHERE InPreMainID = @lPreMainID), 0)
     WHERE InPreMainID = @lPreMainID
END
GO

-- B2C parcels of an order bill: the order's pieces, weight and volume from them.
CREATE PROCEDURE dbo.AW_B2CExpress @lOPType int, @lOrderBillId int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.SvcOrderBill SET
        PreQty = (SELECT COUNT(*) FROM dbo.B2CExpress WHERE OrderBillID = @lOrderBillId),
        PreWT = ISNULL((SELECT SUM(B2CStockWt) FROM dbo.B2CExpress WHERE OrderBillID = @lOrderBillId), 0),
        PreVol = ISNULL((SELECT SUM(B2CStockVol) FROM dbo.B2CExpress WHERE OrderBillID = @lOrderBillId), 0)
     WHERE OrderBillID = @lOrderBillId
END
GO

-- A sales task saved (更换商品状态): its customer takes the task's status.
CREATE PROCEDURE dbo.AW_ChangeSaleBaseStatus @lOPType int, @lMainID int AS
BEGIN
    SET NOCOUNT ON
    UPDATE dbo.MySaleBase SET CustomerStatus = (SELECT TaskStatus FROM dbo.MySaleTask WHERE MySaleTaskID = @lMainID)
     WHERE SaleBaseID = (SELECT SaleBaseID FROM dbo.MySaleTask WHERE MySaleTaskID = @lMainID)
       AND (SELECT TaskStatus FROM dbo.MySaleTask WHERE MySaleTaskID = @lMainID) IS NOT NULL
END
GO
