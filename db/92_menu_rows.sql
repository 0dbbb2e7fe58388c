-- Rows the menu's record pages need (see the page named on each row).

-- SysCaption: MTEmployee.aspx (and MTEmployeeDriverRec.aspx) show it when an employee is saved without a department.
INSERT INTO dbo.SysCaption (CaptionIndex,Caption0,Caption1) VALUES
    (50261100,N'部门不能为空','The department is required')
GO

-- MTDepartment: MTEmployee.aspx saves an employee only with a department; the first one to choose.
INSERT INTO dbo.MTDepartment (DepartmentNo,DepartmentNameC,DepartmentNameE,RemberCode,ValidFlag,DeleteFlag,SubLevel,MakingDate,MakingPersonNo) VALUES
    ('01',N'总部','Head Office','01',1,0,0,GETDATE(),'admin')
GO
