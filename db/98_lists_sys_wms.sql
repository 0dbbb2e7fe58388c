-- Form lists (CtlListView FormIndex 3101-3199) of the list pages whose markup lost their FormIndex: SysFormList + SysDBField
-- + SysListDetail, with the tables and relations of each page's filter and the key it reads back (column captions by DBFieldIndex)
INSERT INTO dbo.SysCaption (CaptionIndex,Caption0,Caption1) VALUES
    (97050101,N'可出库库位','Stock Locations'),
    (97050102,N'预配库存','Allocable Stock'),
    (97050103,N'预出库分配明细','Pre-shipment Allocations'),
    (97050104,N'预出库条码明细','Pre-shipment Item Details'),
    (97050105,N'车辆单','Car Bills'),
    (9750001,N'卡板明细ID','Pallet Line ID'),
    (9750002,N'库位','Location'),
    (9750003,N'入库单号','Receipt No'),
    (9750004,N'货物编号','Cargo No'),
    (9750005,N'入仓件数','Pieces In'),
    (9750006,N'已出件数','Pieces Out'),
    (9750007,N'预出库分配ID','Allocation ID'),
    (9750008,N'入库明细ID','Receipt Line ID'),
    (9750009,N'库位','Location'),
    (9750010,N'数量','Quantity'),
    (9750011,N'条码明细ID','Item Detail ID'),
    (9750012,N'条码','Bar Code'),
    (9750013,N'数量','Quantity'),
    (9750014,N'车辆单ID','Car Bill ID'),
    (9750015,N'车辆单号','Car Bill No'),
    (9750016,N'车牌号','Car No'),
    (9750017,N'司机','Driver')
GO
SET IDENTITY_INSERT dbo.SysFormList ON
INSERT INTO dbo.SysFormList (FormListIndex,FormName,FormCaptionIdx,FrameIndex,FormType,Description,AllTable,TableRelation,WhereString,OrderByString,GroupByString,TotalCols,DoNewUpdate,PvValIndex,PvBitIndex,PreviligeFlag,PrvStatusFlag,FormScript) VALUES
    (3101,'WMSOutLocationLstList',97050101,0,0,N'可出库库位 (WMSOutLocationLst.aspx)','WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet','WMSInItem.InMainID=WMSInMain.InMainID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPallet.PalletID=WMSPalletDtl.PalletID','','WMSPallet.LocationNo','','',0,0,0,0,0,''),
    (3102,'WMSOutPreAllocItemDtlList',97050102,0,0,N'预配库存 (WMSOutPreAllocItemDtl.aspx)','WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet','WMSInItem.InMainID=WMSInMain.InMainID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSPallet.PalletID=WMSPalletDtl.PalletID','','WMSPallet.LocationNo','','',0,0,0,0,0,''),
    (3103,'WMSOutPreItemDtlViewLstList',97050103,0,0,N'预出库分配明细 (WMSOutPreItemDtlViewLst.aspx)','WMSOutPreItemDtl','','','WMSOutPreItemDtl.OutPreItemDtlID','','',0,0,0,0,0,''),
    (3104,'WMSOutPreItemDtlViewLstDtl',97050104,0,0,N'预出库条码明细 (WMSOutPreItemDtlViewLst.aspx)','WMSInItemDtl','','','WMSInItemDtl.ItemDtlID','','',0,0,0,0,0,''),
    (3105,'TrkCarListAddList',97050105,0,0,N'车辆单 (TrkCarListAdd.aspx)','TrkCarBill','','','TrkCarBill.TrkCarBillID Desc','','',0,0,0,0,0,'')
SET IDENTITY_INSERT dbo.SysFormList OFF
GO
SET IDENTITY_INSERT dbo.SysDBField ON
INSERT INTO dbo.SysDBField (DBFieldIndex,TableName,FieldName,FieldType,DataType,MstTypeIndex,SubTypeIndex,FieldNameAS) VALUES
    (9750001,'WMSPalletDtl','PalletDtlID',0,5,0,0,'PalletDtlID'),
    (9750002,'WMSPallet','LocationNo',0,2,0,0,'LocationNo'),
    (9750003,'WMSInMain','InMainCode',0,2,0,0,'InMainCode'),
    (9750004,'WMSInItem','InItemCargoNo',0,2,0,0,'InItemCargoNo'),
    (9750005,'WMSPalletDtl','PalletInCount',0,3,0,0,'PalletInCount'),
    (9750006,'WMSPalletDtl','OutPcsQty',0,3,0,0,'OutPcsQty'),
    (9750007,'WMSOutPreItemDtl','OutPreItemDtlID',0,5,0,0,'OutPreItemDtlID'),
    (9750008,'WMSOutPreItemDtl','InItemID',0,5,0,0,'InItemID'),
    (9750009,'WMSOutPreItemDtl','PreLocationNo',0,2,0,0,'PreLocationNo'),
    (9750010,'WMSOutPreItemDtl','PreItemDtlQty',0,3,0,0,'PreItemDtlQty'),
    (9750011,'WMSInItemDtl','ItemDtlID',0,5,0,0,'ItemDtlID'),
    (9750012,'WMSInItemDtl','DtlBarCode',0,2,0,0,'DtlBarCode'),
    (9750013,'WMSInItemDtl','DtlQty',0,3,0,0,'DtlQty'),
    (9750014,'TrkCarBill','TrkCarBillID',0,5,0,0,'TrkCarBillID'),
    (9750015,'TrkCarBill','CarBillCode',0,2,0,0,'CarBillCode'),
    (9750016,'TrkCarBill','CarCode',0,2,0,0,'CarCode'),
    (9750017,'TrkCarBill','DriverNo',0,2,0,0,'DriverNo')
SET IDENTITY_INSERT dbo.SysDBField OFF
GO
INSERT INTO dbo.SysListDetail (FormListIndex,DBFieldIndex,OrderIndex,Width,SQLOperator,DefaultSet,DeleteFlag,BracketLeft,BracketRight,ConditionType) VALUES
    (3101,9750001,1,0,0,'',0,0,0,0),
    (3101,9750002,2,1200,0,'',0,0,0,0),
    (3101,9750003,3,1500,0,'',0,0,0,0),
    (3101,9750004,4,1500,0,'',0,0,0,0),
    (3101,9750005,5,1000,0,'',0,0,0,0),
    (3101,9750006,6,1000,0,'',0,0,0,0),
    (3102,9750001,1,0,0,'',0,0,0,0),
    (3102,9750002,2,1200,0,'',0,0,0,0),
    (3102,9750003,3,1500,0,'',0,0,0,0),
    (3102,9750004,4,1500,0,'',0,0,0,0),
    (3102,9750005,5,1000,0,'',0,0,0,0),
    (3102,9750006,6,1000,0,'',0,0,0,0),
    (3103,9750007,1,0,0,'',0,0,0,0),
    (3103,9750008,2,1000,0,'',0,0,0,0),
    (3103,9750009,3,1200,0,'',0,0,0,0),
    (3103,9750010,4,1000,0,'',0,0,0,0),
    (3104,9750011,1,0,0,'',0,0,0,0),
    (3104,9750012,2,2000,0,'',0,0,0,0),
    (3104,9750013,3,1000,0,'',0,0,0,0),
    (3105,9750014,1,0,0,'',0,0,0,0),
    (3105,9750015,2,1500,0,'',0,0,0,0),
    (3105,9750016,3,1200,0,'',0,0,0,0),
    (3105,9750017,4,1200,0,'',0,0,0,0)
GO
