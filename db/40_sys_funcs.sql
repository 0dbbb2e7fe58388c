-- The program's scalar functions (dbo.Fun_*), written from the SQL text that calls them.
-- Quantities are summed from the WMS/MMS/Svc tables of 20_svc_mt.sql and 30_wms_fin_trk.sql.

-- Date and time of a list column (SysDBField.SubTypeIndex 120/121): yyyy-MM-dd HH:mm; empty for no date.
CREATE FUNCTION dbo.Fun_FormatTime(@dtValue datetime) RETURNS nvarchar(20) AS
BEGIN
    IF @dtValue IS NULL OR @dtValue < '1901-01-01' RETURN ''
    RETURN CONVERT(varchar(16), @dtValue, 120)
END
GO

-- Short date and time of a list column (SubTypeIndex 122): MM-dd HH:mm; empty for no date.
CREATE FUNCTION dbo.Fun_FormatTimeShort(@dtValue datetime) RETURNS nvarchar(20) AS
BEGIN
    IF @dtValue IS NULL OR @dtValue < '1901-01-01' RETURN ''
    RETURN RIGHT(CONVERT(varchar(16), @dtValue, 120), 11)
END
GO

-- Text (language 0) of a constant: SysConst row of convert type @lConvertIdx and value @lValue.
CREATE FUNCTION dbo.Fun_ConvertConst(@lConvertIdx int, @lValue int) RETURNS nvarchar(200) AS
BEGIN
    DECLARE @strText nvarchar(200)
    SELECT @strText = Language0 FROM dbo.SysConst WHERE ConvertIdx = @lConvertIdx AND ConstValue = @lValue
    RETURN ISNULL(@strText, '')
END
GO

-- Privilege bit of a profile: item @lValIdx (0-based) of SysPrevilige.PrvChar, bit @lBitIdx; 1 when set.
CREATE FUNCTION dbo.Fun_SysPrvGetBit(@lPreviligeID int, @lValIdx int, @lBitIdx int) RETURNS int AS
BEGIN
    DECLARE @strPrv nvarchar(max), @strItem nvarchar(50), @lPos int, @lIdx int
    IF @lValIdx IS NULL OR @lBitIdx IS NULL OR @lValIdx < 0 OR @lBitIdx < 0 OR @lBitIdx > 30 RETURN 0
    SELECT @strPrv = PrvChar FROM dbo.SysPrevilige WHERE PreviligeID = @lPreviligeID
    SET @strPrv = ISNULL(@strPrv, '') + ','
    SET @lIdx = 0
    WHILE @lIdx < @lValIdx
    BEGIN
        SET @lPos = CHARINDEX(',', @strPrv)
        IF @lPos = 0 RETURN 0
        SET @strPrv = SUBSTRING(@strPrv, @lPos + 1, LEN(@strPrv))
        SET @lIdx = @lIdx + 1
    END
    IF CHARINDEX(',', @strPrv) <= 1 RETURN 0
    SET @strItem = LEFT(@strPrv, CHARINDEX(',', @strPrv) - 1)
    IF ISNUMERIC(@strItem) = 0 RETURN 0
    IF (CAST(@strItem AS int) & POWER(2, @lBitIdx)) <> 0 RETURN 1
    RETURN 0
END
GO

-- TEU of a house bill: its containers counted by MTContainerType.EqualToCount.
CREATE FUNCTION dbo.Fun_FMSGetEqualToCount(@lHBillID int) RETURNS decimal(18,2) AS
BEGIN
    DECLARE @dCount decimal(18,2)
    SELECT @dCount = SUM(ISNULL(SvcOrderContainer.ContainerCount, 1) * ISNULL(MTContainerType.EqualToCount, 1))
      FROM dbo.SvcOrderContainer, dbo.MTContainerType
     WHERE SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo AND SvcOrderContainer.HBillID = @lHBillID
    RETURN ISNULL(@dCount, 0)
END
GO

-- Fee total of a house bill: @lCreditDebit 0 receivable / 1 payable; @lType 1 all fees, 2 fees not yet settled.
CREATE FUNCTION dbo.Fun_FMSGetHBLMoney(@lHBillID int, @lCreditDebit int, @lType int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dAmount decimal(18,4)
    IF @lType = 2
        SELECT @dAmount = SUM(ISNULL(FeeAmount, 0) * ISNULL(NULLIF(ExchangeRate, 0), 1) - ISNULL(FeeOverAmount, 0))
          FROM dbo.SvcOrderFee WHERE HBillID = @lHBillID AND CreditDebitType = @lCreditDebit
    ELSE
        SELECT @dAmount = SUM(ISNULL(FeeAmount, 0) * ISNULL(NULLIF(ExchangeRate, 0), 1))
          FROM dbo.SvcOrderFee WHERE HBillID = @lHBillID AND CreditDebitType = @lCreditDebit
    RETURN ISNULL(@dAmount, 0)
END
GO

-- Voucher codes of an account (SvcAccount.VoucherCode, else the vouchers that settled it), comma separated.
CREATE FUNCTION dbo.Fun_FMSFinvoercode(@lAccountID int) RETURNS nvarchar(1000) AS
BEGIN
    DECLARE @strCodes nvarchar(1000), @lVoucherID int, @strCode nvarchar(200)
    SELECT @strCodes = ISNULL(VoucherCode, '') FROM dbo.SvcAccount WHERE AccountID = @lAccountID
    IF LEN(ISNULL(@strCodes, '')) > 0 RETURN @strCodes
    SET @strCodes = ''
    SELECT @lVoucherID = MIN(VoucherID) FROM dbo.SysAccOverLog WHERE AccountID = @lAccountID AND VoucherID > 0
    WHILE @lVoucherID IS NOT NULL
    BEGIN
        SET @strCode = NULL
        SELECT @strCode = VoucherCode FROM dbo.FinVoucher WHERE VoucherID = @lVoucherID
        IF LEN(ISNULL(@strCode, '')) > 0
        BEGIN
            IF LEN(@strCodes) > 0 SET @strCodes = @strCodes + ','
            SET @strCodes = @strCodes + @strCode
        END
        SELECT @lVoucherID = MIN(VoucherID) FROM dbo.SysAccOverLog WHERE AccountID = @lAccountID AND VoucherID > @lVoucherID
    END
    RETURN @strCodes
END
GO

-- Check note codes an account is on, comma separated (@lType is kept for the callers; 0 = all notes).
CREATE FUNCTION dbo.Fun_FMSCheckNote(@lAccountID int, @lType int) RETURNS nvarchar(1000) AS
BEGIN
    DECLARE @strCodes nvarchar(1000), @lNoteID int, @strCode nvarchar(200)
    SET @strCodes = ''
    SELECT @lNoteID = MIN(CheckNoteID) FROM dbo.SvcCheckNoteDetail WHERE AccountID = @lAccountID
    WHILE @lNoteID IS NOT NULL
    BEGIN
        SET @strCode = NULL
        SELECT @strCode = CheckNoteCode FROM dbo.SvcCheckNote WHERE CheckNoteID = @lNoteID AND ISNULL(DeleteFlag, 0) = 0
        IF LEN(ISNULL(@strCode, '')) > 0
        BEGIN
            IF LEN(@strCodes) > 0 SET @strCodes = @strCodes + ','
            SET @strCodes = @strCodes + @strCode
        END
        SELECT @lNoteID = MIN(CheckNoteID) FROM dbo.SvcCheckNoteDetail WHERE AccountID = @lAccountID AND CheckNoteID > @lNoteID
    END
    RETURN @strCodes
END
GO

-- Handling fee (HD) of a house bill: receivable fees of fee type 'HD' less the payable ones.
CREATE FUNCTION dbo.FUN_DSVHDFEE(@lHBillID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dCredit decimal(18,4), @dDebit decimal(18,4)
    SELECT @dCredit = SUM(ISNULL(TotalFeeAmount, 0)) FROM dbo.SvcAccount WHERE HBillID = @lHBillID AND FeeTypeNo = 'HD' AND CreditDebitType = 0
    SELECT @dDebit = SUM(ISNULL(TotalFeeAmount, 0)) FROM dbo.SvcAccount WHERE HBillID = @lHBillID AND FeeTypeNo = 'HD' AND CreditDebitType = 1
    RETURN ISNULL(@dCredit, 0) - ISNULL(@dDebit, 0)
END
GO

-- Pieces of a receipt line already put on pallets.
CREATE FUNCTION dbo.Fun_WMSQtyInItemPallet(@lInItemID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(PalletInCount, 0)) FROM dbo.WMSPalletDtl WHERE InItemID = @lInItemID
    RETURN ISNULL(@dQty, 0)
END
GO

-- Pieces of a receipt line on pallets that stand on a location (shelved).
CREATE FUNCTION dbo.Fun_WMSQtyInItemShelve(@lInItemID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(WMSPalletDtl.PalletInCount, 0)) FROM dbo.WMSPalletDtl, dbo.WMSPallet
     WHERE WMSPalletDtl.PalletID = WMSPallet.PalletID AND WMSPalletDtl.InItemID = @lInItemID AND LEN(ISNULL(WMSPallet.LocationNo, '')) > 0
    RETURN ISNULL(@dQty, 0)
END
GO

-- Pieces of a receipt line that can still go on a pallet.
CREATE FUNCTION dbo.Fun_CanAddToPalletItem(@lInItemID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = ISNULL(InItemQty, 0) FROM dbo.WMSInItem WHERE InItemID = @lInItemID
    RETURN ISNULL(@dQty, 0) - dbo.Fun_WMSQtyInItemPallet(@lInItemID)
END
GO

-- Pieces of a receipt line on pallets, less what left them.
CREATE FUNCTION dbo.Fun_TotalPalletDtlPCS(@lInItemID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(PalletInCount, 0) - ISNULL(OutPcsQty, 0)) FROM dbo.WMSPalletDtl WHERE InItemID = @lInItemID
    RETURN ISNULL(@dQty, 0)
END
GO

-- Pieces of a pallet line already planned out (outbound plan details on that pallet line).
CREATE FUNCTION dbo.Fun_CanOutPreItemDtlPalletQty(@lPalletDtlID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(PreItemDtlQty, 0)) FROM dbo.WMSOutPreItemDtl WHERE PrePalletDtlID = @lPalletDtlID
    RETURN ISNULL(@dQty, 0)
END
GO

-- Material class by tree level: 1 大类, 2 中类, else 小类.
CREATE FUNCTION dbo.Fun_MTMaterialType(@lSubLevel int) RETURNS nvarchar(20) AS
BEGIN
    IF @lSubLevel = 1 RETURN N'大类'
    IF @lSubLevel = 2 RETURN N'中类'
    RETURN N'小类'
END
GO

-- Barcode details scanned in for the lines of a receipt with the given cargo, code and style.
CREATE FUNCTION dbo.Fun_WMSHandleTotalInItemDtl(@lInMainID int, @strCargoNo nvarchar(200), @strCodeNo nvarchar(200), @strStyleNo nvarchar(200)) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(WMSInItemDtl.DtlQty, 1)) FROM dbo.WMSInItemDtl, dbo.WMSInItem
     WHERE WMSInItemDtl.InItemID = WMSInItem.InItemID AND WMSInItem.InMainID = @lInMainID
       AND ISNULL(WMSInItem.InItemCargoNo, '') = ISNULL(@strCargoNo, '') AND ISNULL(WMSInItem.InItemCodeNo, '') = ISNULL(@strCodeNo, '')
       AND ISNULL(WMSInItem.InItemStyleNo, '') = ISNULL(@strStyleNo, '')
    RETURN ISNULL(@dQty, 0)
END
GO

-- Material of an inbound plan line: @lType 0 its name, 1 its pieces per package.
CREATE FUNCTION dbo.Fun_GetMaterialNameC(@lInPreItemID int, @lType int) RETURNS nvarchar(500) AS
BEGIN
    DECLARE @strName nvarchar(500), @dPcs decimal(18,4)
    SELECT @strName = MTMaterial.MaterialNameC, @dPcs = MTMaterial.PCSPerPallet
      FROM dbo.WMSInPreItem, dbo.MTMaterial WHERE WMSInPreItem.InPreItemCargoNo = MTMaterial.MaterialNo AND WMSInPreItem.InPreItemID = @lInPreItemID
    IF @lType = 1 RETURN CAST(ISNULL(@dPcs, 1) AS nvarchar(50))
    RETURN ISNULL(@strName, '')
END
GO

-- Barcode pieces allocated to an outbound plan detail.
CREATE FUNCTION dbo.Fun_WMSQtyBCOutPreItemDtl(@lOutPreItemDtlID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(DtlBarCodeQty, 0)) FROM dbo.WMSOutPreItemDtlBC WHERE OutPreItemDtlID = @lOutPreItemDtlID
    RETURN ISNULL(@dQty, 0)
END
GO

-- Pieces in stock for the cargo of an outbound plan line (received less shipped), in its warehouse.
CREATE FUNCTION dbo.Fun_WMSQtyInStock(@lOutPreItemID int, @strAttach nvarchar(200)) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4), @strCargoNo nvarchar(200), @strWareHouseNo nvarchar(200)
    SELECT @strCargoNo = WMSOutPreItem.OutPreItemCargoNo, @strWareHouseNo = WMSOutPreMain.WareHouseNo
      FROM dbo.WMSOutPreItem, dbo.WMSOutPreMain WHERE WMSOutPreItem.OutPreMainID = WMSOutPreMain.OutPreMainID AND WMSOutPreItem.OutPreItemID = @lOutPreItemID
    SELECT @dQty = SUM(ISNULL(WMSInItem.InItemQty, 0) - ISNULL(WMSInItem.InItemOutQty, 0)) FROM dbo.WMSInItem, dbo.WMSInMain
     WHERE WMSInItem.InMainID = WMSInMain.InMainID AND WMSInItem.InItemCargoNo = @strCargoNo
       AND ISNULL(WMSInMain.WareHouseNo, '') = ISNULL(@strWareHouseNo, '') AND ISNULL(WMSInMain.ConfirmFlag, 0) = 1
    RETURN ISNULL(@dQty, 0)
END
GO

-- Stock as Fun_WMSQtyInStock, less the frozen pieces.
CREATE FUNCTION dbo.Fun_WMSQtyInStockNoFrz(@lOutPreItemID int) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dFrz decimal(18,4), @strCargoNo nvarchar(200)
    SELECT @strCargoNo = OutPreItemCargoNo FROM dbo.WMSOutPreItem WHERE OutPreItemID = @lOutPreItemID
    SELECT @dFrz = SUM(ISNULL(InItemFreezePCS, 0)) FROM dbo.WMSInItem WHERE InItemCargoNo = @strCargoNo
    RETURN dbo.Fun_WMSQtyInStock(@lOutPreItemID, '') - ISNULL(@dFrz, 0)
END
GO

-- Pieces of the same cargo held by other outbound plan lines not yet shipped.
CREATE FUNCTION dbo.Fun_WMSQtyUsed(@lOutPreItemID int, @strAttach nvarchar(200)) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4), @strCargoNo nvarchar(200)
    SELECT @strCargoNo = OutPreItemCargoNo FROM dbo.WMSOutPreItem WHERE OutPreItemID = @lOutPreItemID
    SELECT @dQty = SUM(ISNULL(OutPreItemQty, 0) - ISNULL(OutPreItemOutQty, 0)) FROM dbo.WMSOutPreItem
     WHERE OutPreItemCargoNo = @strCargoNo AND OutPreItemID <> @lOutPreItemID AND ISNULL(OutPreItemQty, 0) > ISNULL(OutPreItemOutQty, 0)
    RETURN ISNULL(@dQty, 0)
END
GO

-- Stock of a cargo in a warehouse for a customer: received less shipped pieces (the site is kept for the callers).
CREATE FUNCTION dbo.Fun_WMSInStock(@strCargoNo nvarchar(200), @strSiteNo nvarchar(200), @strCustomerNo nvarchar(200), @strWareHouseNo nvarchar(200)) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(WMSInItem.InItemQty, 0) - ISNULL(WMSInItem.InItemOutQty, 0)) FROM dbo.WMSInItem, dbo.WMSInMain
     WHERE WMSInItem.InMainID = WMSInMain.InMainID AND WMSInItem.InItemCargoNo = @strCargoNo
       AND ISNULL(WMSInMain.InCustomerNo, '') = ISNULL(@strCustomerNo, '') AND ISNULL(WMSInMain.WareHouseNo, '') = ISNULL(@strWareHouseNo, '')
    RETURN ISNULL(@dQty, 0)
END
GO

-- Railway tonnage of a cargo on the way to a warehouse for a customer: sent but not yet received.
CREATE FUNCTION dbo.Fun_WMSRailwayInTans(@strCargoNo nvarchar(200), @strSiteNo nvarchar(200), @strCustomerNo nvarchar(200), @strWareHouseNo nvarchar(200)) RETURNS decimal(18,4) AS
BEGIN
    DECLARE @dQty decimal(18,4)
    SELECT @dQty = SUM(ISNULL(TonageCount, 0) - ISNULL(CumInMainWeight, 0)) FROM dbo.WMSRailway
     WHERE CargoName = @strCargoNo AND ISNULL(StockCustomerNo, '') = ISNULL(@strCustomerNo, '')
       AND ISNULL(WarehouseNo, '') = ISNULL(@strWareHouseNo, '') AND ISNULL(TonageCount, 0) > ISNULL(CumInMainWeight, 0)
    RETURN ISNULL(@dQty, 0)
END
GO
