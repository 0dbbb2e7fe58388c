-- Rows that pages read and that nothing else holds (see the page named on each row).

-- SystemSet: last period close; FinVoucher.MakeGuanZhang/CancelGuanZhang update both rows (Update only),
-- FinFlatAccountfee.aspx and FMSGuanZhang.aspx read them (10801: period yyyyMM; none closed yet).
INSERT INTO dbo.SystemSet (SetIndex,SetValue,SetDescription,EditFlag) VALUES
    (10800,'1900-01-01 00:00:00',N'上次关账日期',1),
    (10801,'190001',N'上次关账账期(yyyyMM)',1)
GO
