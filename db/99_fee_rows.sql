-- Rows the fee pages need.

-- MTFeeGroup: TMSFeeInputGrp offers its grid rows only once a fee group is chosen (its picker lists the customer's own
-- groups and those without a customer); one group for every customer, with no items of its own.
INSERT INTO dbo.MTFeeGroup (FeeGroupNo,FeeGroupNameC,FeeGroupNameE,RemberCode,CustomerNo,ValidFlag,DeleteFlag) VALUES
    ('FG01',N'通用费用组','General fees','TY','',1,0)
GO
