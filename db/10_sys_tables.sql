-- The program's own tables: Sys* (settings, captions, constants, lookups, flow numbers, form lists, menus,
-- privileges, EDI, tasks, logs) and MTEmployee. Columns and types worked out from the SQL text and entity classes
-- of the parts (0*/src, chiefly 015_CalvoBex and 029_FennozaAWSysPrevlige).

CREATE TABLE dbo.MTEmployee (
    EMail nvarchar(500),
    EmployeeNo nvarchar(200),
    EmployeeNameC nvarchar(500),
    Mobile nvarchar(200),
    ValidFlag int,
    IDCode nvarchar(200),
    ClassNo nvarchar(200),
    DepartmentNo nvarchar(200),
    Password nvarchar(200),
    InetFlag int,
    LoginType int,
    MTCustomerNo nvarchar(200),
    PreviligeID int,
    EmployeeNameE nvarchar(500),
    Tel nvarchar(200),
    EmployeeType int,
    RemberCode nvarchar(200),
    DeleteFlag int,
    CryPassword nvarchar(500),
    SexType int,
    MarrigeType int,
    BirthDate datetime,
    Profession nvarchar(200),
    BP nvarchar(200),
    Address nvarchar(500),
    EmployeeNote nvarchar(max),
    City nvarchar(200),
    CountryNo nvarchar(200),
    Note nvarchar(max),
    WorkDate datetime,
    IDAddress nvarchar(500),
    TelBranch nvarchar(200),
    UserType int,
    SubLevel int,
    FatherNo nvarchar(200),
    Position nvarchar(200),
    FlowCode nvarchar(200),
    StandarCode nvarchar(200),
    TimeLocal int,
    TimeInet int,
    HWCode nvarchar(200),
    ParallelType int,
    ContactNo nvarchar(200),
    HWSubCode nvarchar(200),
    WareHouseNo nvarchar(200),
    SectionNo nvarchar(200),
    TMSSiteNo nvarchar(200),
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    LastLoginDate datetime,
    LastChangeDate datetime,
    PwdChangeType int,
    UserLockDate datetime,
    UserLockType int
)
GO

CREATE TABLE dbo.SysAccLog (
    AccLogID int IDENTITY(1,1) PRIMARY KEY,
    AccLogType int,
    AccountID int,
    OperateDate datetime,
    OperatePersonNo nvarchar(200),
    InvoiceCode nvarchar(200),
    CallCode nvarchar(200),
    CheckCode nvarchar(200),
    SubAccountCode nvarchar(200),
    OverFeeAmount decimal(18,4),
    OperateNote nvarchar(max),
    BankNo nvarchar(200),
    AccountPayType int,
    FeeTypeNo nvarchar(200),
    TransFlag int,
    TransDate datetime,
    WMSInPreMainID int,
    WMSInMainID int,
    WMSOutPreMainID int,
    WMSOutMainID int,
    WMSStkFeeMakeID int,
    WMSOutSaleID int,
    WMSInventoryID int,
    WMSPalletID int,
    WMSMortgageID int,
    WMSProcessID int,
    TrkCarBillID int,
    TrkTruckBillID int,
    TrkProcessID int,
    ConMConID int,
    ConBillID int,
    HBillID int,
    OrderFeeID int,
    InvoiceID int,
    VoucherID int,
    VoucherFeeID int,
    MTKeyNo nvarchar(200),
    MTType int,
    B2CExpressID int,
    PriPriceID int,
    Out1ID int,
    Out2ID int,
    Out3ID int,
    Out4ID int,
    Out5ID int,
    MstType int,
    OrderBillID int,
    WMSMortReleaseID int,
    CheckNoteID int,
    CRMAGREEMENTNO nvarchar(200)
)
GO

CREATE TABLE dbo.SysAccOverLog (
    AccOverLogID int IDENTITY(1,1) PRIMARY KEY,
    OverFee decimal(18,4),
    AccountID int,
    VoucherID int,
    AccOverType int,
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    OverCurrType int,
    OverPayType int,
    OverInvoCode nvarchar(200),
    OverCallCode nvarchar(200),
    OverCheckCode nvarchar(200),
    OverSubAccCode nvarchar(200),
    OverNote nvarchar(max),
    LogOverFlag int,
    LogOverDate datetime,
    LogOverPersonNo nvarchar(max),
    LogBackFlag int,
    LogBackDate datetime,
    LogBackPersonNo nvarchar(max),
    BankNo nvarchar(200),
    OPOverDate datetime,
    PayAmount decimal(18,4),
    PayCurrencyType int,
    ErrorNote nvarchar(max),
    OverExchRate decimal(18,4),
    InitExchRate decimal(18,4),
    ExchAmount decimal(18,4),
    FinAmount decimal(18,4)
)
GO

CREATE TABLE dbo.SysAppCert (
    OPDate datetime,
    CustomerNo nvarchar(200),
    HostName nvarchar(500),
    IPAddrLCL nvarchar(500),
    IPAddrGLB nvarchar(500),
    HWCode nvarchar(200),
    CertType int,
    USBKey nvarchar(200),
    CustomerType int,
    UseDay int,
    UseBranch int,
    UseUser int,
    OPPersonNo nvarchar(200),
    CustomerName nvarchar(500),
    CertText nvarchar(max)
)
GO

CREATE TABLE dbo.SysAppDBReg (
    DBRegType int,
    CustomerNo nvarchar(200),
    SvrURL nvarchar(max),
    SvrType int,
    BranchCount decimal(18,4),
    UserDayCount decimal(18,4),
    DBSvrName nvarchar(500),
    DBSvrIP nvarchar(200),
    DBSvrHWCode nvarchar(200),
    DBSvrTime nvarchar(200),
    CurrSvrName nvarchar(500),
    CurrSvrIP nvarchar(200),
    MakingDate datetime,
    DBRegResult int,
    DBRegError nvarchar(200)
)
GO

CREATE TABLE dbo.SysBLLog (
    BLLogID int IDENTITY(1,1) PRIMARY KEY,
    DBCaption nvarchar(200),
    FieldName nvarchar(500),
    FieldNameSub nvarchar(500),
    HBLID int,
    UpdateFlag int,
    BLLogType int,
    OperateDate datetime,
    OperatePersonNo nvarchar(200),
    DBFieldIdx int,
    LogContent nvarchar(max),
    ValueInit nvarchar(200),
    ValueDest nvarchar(200),
    UpdateDate datetime,
    UpdatePersonNo nvarchar(200),
    UpdateNote nvarchar(max),
    ConfirmFlag int,
    ConfirmPersonNo nvarchar(200),
    ConfirmDate datetime,
    ConfirmNote nvarchar(max)
)
GO

CREATE TABLE dbo.SysCaption (
    CaptionIndex int PRIMARY KEY,
    Caption0 nvarchar(500),
    Caption1 nvarchar(500),
    Caption2 nvarchar(500),
    Caption3 nvarchar(500),
    Caption4 nvarchar(500),
    CapDesc0 nvarchar(max),
    CapDesc1 nvarchar(max),
    CapDesc2 nvarchar(max),
    CapDesc3 nvarchar(max),
    CapDesc4 nvarchar(max)
)
GO

CREATE TABLE dbo.SysConst (
    ConstIdx int IDENTITY(1,1) PRIMARY KEY,
    Language0 nvarchar(200),
    ListIdx int,
    ConstValue int,
    ConvertIdx int,
    Language1 nvarchar(200),
    Language2 nvarchar(200),
    ValidFlag int,
    OrderIdx int,
    Note nvarchar(max),
    ConstTypeID int
)
GO

CREATE TABLE dbo.SysConstType (
    ConstTypeID int IDENTITY(1,1) PRIMARY KEY,
    ListIdx int,
    ConvertIdx int,
    ConstTypeName nvarchar(500),
    AppType int,
    SystemType int,
    TableName nvarchar(500),
    FieldName nvarchar(500),
    ConstNote nvarchar(max),
    SubCount int,
    SubAllField nvarchar(200)
)
GO

CREATE TABLE dbo.SysDBField (
    DBFieldIndex int IDENTITY(1,1) PRIMARY KEY,
    TableName nvarchar(500),
    FieldName nvarchar(500),
    FieldType int,
    RenameTable nvarchar(500),
    DataType int,
    MstTypeIndex int,
    SubTypeIndex int,
    Language0 nvarchar(200),
    Language1 nvarchar(200),
    Language2 nvarchar(200),
    Language3 nvarchar(200),
    Language4 nvarchar(200),
    Language5 nvarchar(200),
    MultiLineFlag int,
    FieldSize int,
    FormatText nvarchar(max),
    AttSQL nvarchar(max),
    FieldNameAS nvarchar(500)
)
GO

CREATE TABLE dbo.SysDeskTopItem (
    DeskTopItemID int IDENTITY(1,1) PRIMARY KEY,
    ItemName nvarchar(500),
    ItemDesc nvarchar(max),
    ValidFlag int,
    ItemURL nvarchar(max),
    ItemCapIndex int,
    OrderIndex int,
    PreLevel int,
    DefWidth decimal(18,4),
    DefHeight decimal(18,4),
    DefPrvSQL nvarchar(max)
)
GO

CREATE TABLE dbo.SysDeskTopPrv (
    DeskTopPrvID int IDENTITY(1,1) PRIMARY KEY,
    DeskTopItemID int,
    PreviligeID int
)
GO

CREATE TABLE dbo.SysDeskTopUser (
    DeskTopUserID int IDENTITY(1,1) PRIMARY KEY,
    PreviligeID int,
    DeskTopItemID int,
    RowIndex int,
    OrderIndex int,
    ItemWidth decimal(18,4),
    ItemHeight decimal(18,4),
    ItemPrvSQL nvarchar(max)
)
GO

CREATE TABLE dbo.SysEDIImport (
    EDIImportID int IDENTITY(1,1) PRIMARY KEY,
    EDIType int,
    EDIStatus int,
    EDIFileName nvarchar(500),
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    EDINote nvarchar(max),
    ImportFlag int,
    ImportDate datetime,
    ImportPersonNo nvarchar(200),
    ImportNote nvarchar(max),
    ErrorDesc nvarchar(max),
    ImpDataID int,
    EDIData nvarchar(max),
    EDIFilePath nvarchar(max)
)
GO

CREATE TABLE dbo.SysEDIObject (
    EDIObjectID int IDENTITY(1,1) PRIMARY KEY,
    EDIRuleIdx int,
    EDIDesc nvarchar(max),
    EDIType int,
    ObjectNo nvarchar(200),
    RowStart int,
    MakingPersonNo nvarchar(200),
    MakingDate datetime,
    ExcelType int,
    ValidFlag int,
    ObjectName nvarchar(500),
    ObjectClass nvarchar(200),
    SaveBefScript nvarchar(max),
    SaveAftScript nvarchar(max),
    SheetIdx int,
    AllOverScript nvarchar(max),
    PreviewScript nvarchar(max),
    CreateObjScript nvarchar(max)
)
GO

CREATE TABLE dbo.SysEDIObjField (
    EDIObjFieldID int IDENTITY(1,1) PRIMARY KEY,
    ValidFlag int,
    EDIObjectID int,
    MatchColIdx int,
    EDIFieldType int,
    EDIFieldNote nvarchar(max),
    DataType int,
    MTMatchSQL nvarchar(max),
    FieldCvtScript nvarchar(max),
    FieldDefValue nvarchar(200),
    MustFlag int,
    ObjPropertyName nvarchar(500),
    FieldName nvarchar(500),
    DuplicateType int,
    DuplicateChkSQL nvarchar(max),
    OverWriteFlag int
)
GO

CREATE TABLE dbo.SysEDIOpHis (
    EDIOpHisID int IDENTITY(1,1) PRIMARY KEY,
    EDIOpMainID int,
    HisResult int,
    HisDate datetime,
    HisPersonNo nvarchar(200),
    HisErrMsg nvarchar(max),
    HisKey1 nvarchar(200),
    HisKey2 nvarchar(200),
    HisKey3 nvarchar(200),
    HisNote nvarchar(max),
    HisData nvarchar(max),
    EditFlag int,
    InitFlag int
)
GO

CREATE TABLE dbo.SysEDIOpMain (
    EDIOpMainID int IDENTITY(1,1) PRIMARY KEY,
    ExecCount int,
    EDIType int,
    OPType int,
    MainID int,
    SubID int,
    OutKey1 nvarchar(200),
    OutKey2 nvarchar(200),
    OutKey3 nvarchar(200),
    EDIResult int,
    EDIDate datetime,
    EDIPersonNo nvarchar(200),
    EDIErrMsg nvarchar(max),
    EDIOpNote nvarchar(max)
)
GO

CREATE TABLE dbo.SysEDIOpMTType (
    EDIOpMTTypeID int IDENTITY(1,1) PRIMARY KEY,
    EDIOpTypeIdx int,
    EDIOpTypeName nvarchar(500),
    EDIOpMethod nvarchar(200),
    MTInOutType int,
    MTSendURL nvarchar(max),
    MTSendParaOther nvarchar(200),
    MTSendParaData nvarchar(max),
    ValidFlag int,
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    MTEDIUid nvarchar(200),
    MTEDIPwd nvarchar(200),
    MTEDINote nvarchar(max)
)
GO

CREATE TABLE dbo.SysFlowNo (
    FlowNoIndex int PRIMARY KEY,
    ValidFlag int,
    ConstHead1 nvarchar(200),
    ConstHead2 nvarchar(200),
    ConstHead3 nvarchar(200),
    FlowNoLength int,
    Description nvarchar(max),
    IntervalType int,
    SetDate datetime,
    DateFormatType int,
    LatestDate datetime,
    CurrentCount int,
    FlowIndex1 int,
    FlowIndex2 int,
    FlowIndex3 int,
    FlowIndex4 int,
    FlowIndex5 int,
    FlowIndex6 int,
    FlowIndex7 int,
    FlowIndex8 int,
    FlowIndex9 int,
    FlowIndex10 int,
    StepCount int,
    BackFlag int,
    StartCount int
)
GO

CREATE TABLE dbo.SysFormList (
    FormListIndex int IDENTITY(1,1) PRIMARY KEY,
    PvValIndex int,
    PvBitIndex int,
    FormName nvarchar(500),
    FormCaptionIdx int,
    FrameIndex int,
    FormType int,
    Description nvarchar(max),
    AllTable nvarchar(max),
    TableRelation nvarchar(max),
    WhereString nvarchar(max),
    OrderByString nvarchar(500),
    GroupByString nvarchar(500),
    TempletIndex int,
    PreviligeFlag int,
    PvFormFlag int,
    SPName nvarchar(500),
    FormShowIdx int,
    PrvStatusFlag int,
    TotalCols nvarchar(max),
    DoNewUpdate int,
    FormScript nvarchar(max),
    SQLTable nvarchar(max),
    SQLAttach nvarchar(max),
    SQLWhere nvarchar(max)
)
GO

CREATE TABLE dbo.SysFormListBtn (
    FormListBtnID int IDENTITY(1,1) PRIMARY KEY,
    ServerBody nvarchar(max),
    InnerIdx int,
    FormListIndex int,
    ValidFlag int,
    ListBtnType int,
    OrderIdx int,
    BtnName nvarchar(500),
    FunctionName nvarchar(500),
    FunctionBody nvarchar(max),
    BtnCaptionIdx int,
    BtnCaption nvarchar(200),
    BtnTitleIdx int,
    BtnTitle nvarchar(500),
    BtnWidth int,
    DisableType int,
    PrvLockType int,
    BtnNote nvarchar(max),
    PrvBtnValIdx int,
    PrvBtnBitIdx int,
    PrvShowFlag int,
    MatchIdx int,
    VisibleBody nvarchar(max),
    LatestDate datetime,
    InnerType int,
    BtnImg nvarchar(200),
    BtnMenuType nvarchar(200),
    NewShowFlag int
)
GO

CREATE TABLE dbo.SysFormTab (
    FormTabID int IDENTITY(1,1) PRIMARY KEY,
    ValidFlag int,
    FormPageIndex int,
    OrderIdx int,
    FormListIndex int,
    TabType int,
    TabCaption nvarchar(200),
    TabCapIdx int,
    TabDesc nvarchar(max),
    TabHeight int,
    MatchIndex int,
    AttSQL nvarchar(max),
    TabURL nvarchar(max),
    TabPara nvarchar(200),
    PvValIndex int,
    PvBitIndex int,
    PrvShowFlag int,
    PrvLockType int
)
GO

CREATE TABLE dbo.SysFrame (
    FrameIndex int IDENTITY(1,1) PRIMARY KEY,
    MenuItemCode nvarchar(200),
    MenuItemIdx int,
    TreeItemNo nvarchar(200),
    FrameType int,
    FrameName nvarchar(500),
    FrameCapIndex int,
    FormQryIdx int,
    FormListIdx int,
    FormRecIdx int,
    FormPageIndex int,
    ASPXName nvarchar(500),
    ValidFlag int,
    Description nvarchar(max),
    OrderIdx int,
    TableCol int,
    TableRow int,
    TableHeight int,
    TableWidth int,
    ObjectName nvarchar(500),
    ObjectClass nvarchar(200),
    ObjectKeyField nvarchar(200)
)
GO

CREATE TABLE dbo.SysGPS (
    GPSID int IDENTITY(1,1) PRIMARY KEY,
    Driver nvarchar(200),
    GPSTime datetime,
    CarIndex nvarchar(200),
    CarCode nvarchar(200),
    Direction decimal(18,4),
    Speed decimal(18,4),
    Longitude decimal(18,6),
    Latitude decimal(18,6),
    Height decimal(18,4),
    Location nvarchar(200),
    GPSType int
)
GO

CREATE TABLE dbo.SysListDetail (
    ListDetailID int IDENTITY(1,1) PRIMARY KEY,
    DBFieldIndex int,
    DeleteFlag int,
    FormListIndex int,
    SubComponent nvarchar(200),
    Width int,
    SQLOperator int,
    DefaultSet nvarchar(500),
    BracketLeft int,
    BracketRight int,
    ConditionType int,
    AttachSQL nvarchar(max),
    OrderIndex int,
    ColorType int,
    ColorScript nvarchar(max)
)
GO

CREATE TABLE dbo.SysListUser (
    ListUserID int IDENTITY(1,1) PRIMARY KEY,
    OrderIndex int,
    Width int,
    SQLOperator int,
    DefaultSet nvarchar(200),
    ListDetailID int,
    EmployeeNo nvarchar(200),
    ShowFlag int
)
GO

CREATE TABLE dbo.SysMenuFolder (
    FolderIndex int IDENTITY(1,1) PRIMARY KEY,
    ValidFlag int,
    OrderIndex int,
    PvValIndex int,
    PvBitIndex int,
    FolderCapIndex int,
    FolderCaption nvarchar(200),
    FolderIMG nvarchar(200),
    BackIMG nvarchar(200),
    InitStatus int,
    TypeDesc nvarchar(max),
    ExtFolderIMG nvarchar(200),
    PrvShowFlag int
)
GO

CREATE TABLE dbo.SysMenuItem (
    MenuItemIdx int IDENTITY(1,1) PRIMARY KEY,
    PvValIndex int,
    PvBitIndex int,
    ValidFlag int,
    MenuItemType int,
    OrderIndex int,
    Description nvarchar(max),
    AttachSQL nvarchar(max),
    ItemCapIndex int,
    ItemURL nvarchar(max),
    ItemIMG nvarchar(200),
    ItemTarget nvarchar(200),
    FrameIndex int,
    MenuTreeType int,
    ExtItemIMG nvarchar(200),
    PrvShowFlag int,
    MenuTreeExpand int
)
GO

CREATE TABLE dbo.SysMenuTree (
    TreeItemNo nvarchar(200),
    ItemName nvarchar(500),
    SubLevel int,
    ItemMstType int,
    PvValIndex int,
    PvBitIndex int,
    ValidFlag int,
    OrderIndex int,
    FatherNo nvarchar(200),
    ItemURL nvarchar(max),
    AttSQL nvarchar(max),
    CaptionIdx int,
    ExeName nvarchar(500),
    ItemIMG nvarchar(200),
    ExpandType int,
    PrvShowFlag int
)
GO

CREATE TABLE dbo.SysMonthDetail (
    MonthDetailID int IDENTITY(1,1) PRIMARY KEY,
    MonthGrpIdx int,
    OrderIndex int,
    Caption nvarchar(200),
    CaptionIdx int,
    Width int,
    FieldType int,
    FieldName nvarchar(500),
    FieldExpression nvarchar(200),
    PointType int,
    TotalFlag int,
    ConstType int
)
GO

CREATE TABLE dbo.SysMonthGrp (
    MonthGrpIdx int IDENTITY(1,1) PRIMARY KEY,
    ValidFlag int,
    PrvFormIdx int,
    GrpCaptionIdx int,
    MonCaptionIdx int,
    TotalRowFlag int,
    MonthGrpType int,
    Description nvarchar(max),
    SelectSQL nvarchar(max),
    AttachSQL nvarchar(max),
    FieldSum nvarchar(200),
    FieldDate nvarchar(200),
    FieldGrp nvarchar(200),
    GrpCaption nvarchar(200),
    OrderIdx int,
    PvValIndex int,
    PvBitIndex int,
    QueryIndex int,
    JSFunName nvarchar(500),
    MonthTabID int,
    HavingSQL nvarchar(max),
    MonthScript nvarchar(max),
    PrvShowFlag int
)
GO

CREATE TABLE dbo.SysMonthSend (
    MonthSendID int IDENTITY(1,1) PRIMARY KEY,
    SendType int,
    MonthGrpIdx int,
    ToPersonNo nvarchar(200),
    PrvAttSQL nvarchar(max),
    InnerMSGFlag int,
    CargoMSNFlag int,
    CargoMSNName nvarchar(500),
    EmailFlag int,
    EmailName nvarchar(500),
    SMSFlag int,
    SMSName nvarchar(500),
    FrequencyType int,
    FrequencyDay int,
    SendNote nvarchar(max),
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    LastExecDate datetime,
    ScheduleDate datetime,
    ValidFlag int,
    SysPrtFileID int,
    SendTitle nvarchar(500),
    SendContent nvarchar(max)
)
GO

CREATE TABLE dbo.SysMonthTab (
    MonthTabID int IDENTITY(1,1) PRIMARY KEY,
    ValidFlag int,
    OrderIndex int,
    MonthTabType int,
    TabCaption nvarchar(200),
    TabCaptionIdx int,
    ColsPerRow int
)
GO

CREATE TABLE dbo.SysMonthTabDtl (
    MonthTabDtlID int IDENTITY(1,1) PRIMARY KEY,
    MonthTabDtlType int,
    MonthGrpIdx int,
    MonthTabID int
)
GO

CREATE TABLE dbo.SysMT (
    MTIndex int IDENTITY(1,1) PRIMARY KEY,
    TableName nvarchar(500),
    MainNo nvarchar(200),
    MainName nvarchar(500),
    ShowType int,
    SubNo nvarchar(200),
    SubName nvarchar(500),
    ValidFlag int,
    MTSQLLan0 nvarchar(max),
    MTSQLLan1 nvarchar(max),
    MTSQLLan2 nvarchar(max),
    MTSQLLan3 nvarchar(max),
    FormIdxList int,
    FormIdxRec int,
    CodeLength int,
    FormRecASPX nvarchar(200),
    FormIdxQry int,
    OpenPara nvarchar(200),
    ShowFlag int,
    OrderIdx int,
    ShowIMG nvarchar(200),
    MonthTabID int
)
GO

CREATE TABLE dbo.SysMTRedis (
    ValidFlag int,
    RedisName nvarchar(500),
    RedisType int,
    RedisSQL nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrevilige (
    DocumentLevel int,
    PreviligeID int,
    MessageLevel int,
    OBLStatusLevel int,
    ObjTypePrv int,
    PrvChar nvarchar(max)
)
GO

CREATE TABLE dbo.SysPreviligeDetail (
    PrvDetailID int IDENTITY(1,1) PRIMARY KEY,
    RelationType int,
    PreviligeID int,
    MyValue nvarchar(200),
    PrvItemIndex int,
    OperatorType int,
    ValueType int,
    DBFieldIndex int,
    FormListIndex int,
    OrderIdx int,
    BracketLeft int,
    BracketRight int
)
GO

CREATE TABLE dbo.SysPreviligeItem (
    PrvItemIndex int IDENTITY(1,1) PRIMARY KEY,
    Description nvarchar(max),
    DBFieldIndex int,
    FormListIndex int,
    ValidFlag int,
    PrvTableName nvarchar(200),
    PrvFieldName nvarchar(200),
    PrvFieldType int,
    DefOperator int,
    DefValue nvarchar(200),
    DefSQL nvarchar(max)
)
GO

CREATE TABLE dbo.SysPreviligeQrySQL (
    PrvPrvQrySQLID int IDENTITY(1,1) PRIMARY KEY,
    FormListIndex int,
    PreviligeID int,
    SQLString nvarchar(max),
    SQLDesc nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrtFile (
    SysPrtFileID int IDENTITY(1,1) PRIMARY KEY,
    EditFlag int,
    TempletIdx int,
    OrderIdx int,
    FileName nvarchar(500),
    InnerName nvarchar(500),
    FileNote nvarchar(max),
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    LatestDate datetime,
    LatestPersonNo nvarchar(200),
    DepartmentNo nvarchar(200),
    ExpFileName nvarchar(500),
    TempletData nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrtPic (
    SysPrtPicID int IDENTITY(1,1) PRIMARY KEY,
    MakingDate datetime,
    MakingPersonNo nvarchar(200),
    DepartmentNo nvarchar(200),
    PrtInitFileName nvarchar(500),
    PrtPicFileName nvarchar(500),
    OrderIdx int,
    ValidFlag int,
    PrtPicNote nvarchar(max),
    LockFlag int,
    PrtPicType int,
    PrtPicStatus int,
    PrtPicDesc nvarchar(max),
    EditFlag int
)
GO

CREATE TABLE dbo.SysPrtSend (
    SysPrtSendID int IDENTITY(1,1) PRIMARY KEY,
    MakingDate datetime,
    JIDFrom nvarchar(200),
    JIDTo nvarchar(200),
    ReadFlag int,
    ReadDate datetime,
    SendData nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrvAllDetail (
    PrvAllDetailID int IDENTITY(1,1) PRIMARY KEY,
    RelationType int,
    MyValue nvarchar(200),
    PrvAllItemID int,
    PreviligeID int,
    PrvOutID int
)
GO

CREATE TABLE dbo.SysPrvAllDetailSub (
    PrvAllDetailSubID int IDENTITY(1,1) PRIMARY KEY,
    PrvAllDetailID int,
    PrvOutID int,
    PrvAllItemSubID int
)
GO

CREATE TABLE dbo.SysPrvAllItem (
    PrvAllItemID int IDENTITY(1,1) PRIMARY KEY,
    ItemDesc nvarchar(max),
    ItemType int,
    ValidFlag int,
    MultiFlag int,
    OrderIdx int
)
GO

CREATE TABLE dbo.SysPrvAllItemSub (
    PrvAllItemSubID int IDENTITY(1,1) PRIMARY KEY,
    PrvAllItemID int,
    SubValidFlag int,
    SubItemDesc nvarchar(max),
    SubSQLItem nvarchar(max),
    FormListIndex int,
    DBFieldIndex int,
    OperatorType int,
    ValueType int,
    MyValue nvarchar(200),
    RelationType int
)
GO

CREATE TABLE dbo.SysPrvControl (
    PrvControlID int IDENTITY(1,1) PRIMARY KEY,
    PreviligeID int,
    FormListIndex int,
    ControlName nvarchar(500),
    LockType int,
    ControlDesc nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrvControlItem (
    PrvControlItemID int IDENTITY(1,1) PRIMARY KEY,
    FormListIndex int,
    ControlName nvarchar(500),
    ControlDesc nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrvHardWare (
    HardWareID int IDENTITY(1,1) PRIMARY KEY,
    HWPersonNo nvarchar(200),
    HardWareCode nvarchar(200),
    HardWareType int,
    ValidFlag int,
    CertFlag int,
    MakingPersonNo nvarchar(200),
    MakingDate datetime,
    HardWareNote nvarchar(max)
)
GO

CREATE TABLE dbo.SysPrvOPItem (
    PrvOpItemIdx int IDENTITY(1,1) PRIMARY KEY,
    PrvOpItemValIdx int,
    PrvOpItemBitIdx int,
    PrvOpItemName nvarchar(500),
    ValidFlag int,
    EditFlag int,
    OrderIndex int,
    FrameIndex int,
    PrvShowFlag int
)
GO

CREATE TABLE dbo.SysPrvStatusDetail (
    PrvStatusDetailID int IDENTITY(1,1) PRIMARY KEY,
    PreviligeID int,
    PrvStatusItemIdx int,
    OperatorType int,
    MyValue nvarchar(200),
    ValueType int,
    DBFieldIndex int,
    FormListIndex int
)
GO

CREATE TABLE dbo.SysPrvStatusSet (
    PreviligeID int,
    FormListIndex int,
    PrvAllItems nvarchar(max),
    PrvStatusDesc nvarchar(max),
    PrvFormOpType int
)
GO

CREATE TABLE dbo.SysSetUserGroup (
    SetUserGroupID int IDENTITY(1,1) PRIMARY KEY,
    EmployeeNo nvarchar(200),
    UserGroupNo nvarchar(200)
)
GO

CREATE TABLE dbo.SysShpForm (
    QueryIndex int,
    MstFormIndex int,
    SubFormType int,
    SubFormIndex int,
    SubSelectSQL nvarchar(max),
    SubSubFormType int,
    SubSubFormIndex int,
    SubSubSelectSQL nvarchar(max),
    ShapeFormIndex int,
    FormCaption nvarchar(200),
    TotalCols nvarchar(max),
    Description nvarchar(max),
    ShpCaptionIdx int,
    PvValIndex int,
    PvBitIndex int,
    ValidFlag int,
    MonthTabID int,
    RelateField nvarchar(500),
    PrvFormIdx int,
    RelateSQL nvarchar(max),
    AttachType int,
    MstSelectSQL nvarchar(max),
    ShpFormType int
)
GO

CREATE TABLE dbo.SysSvcRelation (
    SvcRelationID int IDENTITY(1,1) PRIMARY KEY,
    MstRelationType int,
    SubRelationType int,
    From1ID int,
    From2ID int,
    From3ID int,
    From1Type int,
    From2Type int,
    To1ID int,
    To2ID int,
    To3ID int,
    To1Type int,
    To2Type int,
    FromNote nvarchar(max),
    ToNote nvarchar(max)
)
GO

CREATE TABLE dbo.SysTask (
    TaskID int IDENTITY(1,1) PRIMARY KEY,
    TaskName nvarchar(500),
    MakingDate datetime,
    ValidToDate datetime,
    TaskNote nvarchar(max),
    TaskType int,
    TaskKey nvarchar(200),
    CronKey nvarchar(200),
    CronNote nvarchar(max),
    ValidFlag int,
    ResultType nvarchar(max),
    LastRunDate datetime,
    PlugInName nvarchar(500)
)
GO

CREATE TABLE dbo.SysTaskDetail (
    TaskDetailID int IDENTITY(1,1) PRIMARY KEY,
    TaskID int,
    PeroidType int,
    ResultFlag int,
    DailyType int,
    TimeUnitType int,
    Interval int,
    NextRunDate datetime,
    LastRunDate datetime,
    DailyTime nvarchar(200),
    ValidFlag int,
    PlugInName nvarchar(500),
    ErrorNote nvarchar(max)
)
GO

CREATE TABLE dbo.SysTaskToPerson (
    TaskToPersonID int IDENTITY(1,1) PRIMARY KEY,
    TaskID int,
    ToPersonNo nvarchar(200),
    ToPersonType int,
    SendToName nvarchar(500),
    OverFlag int
)
GO

CREATE TABLE dbo.SystemSet (
    SetIndex int PRIMARY KEY,
    SetValue nvarchar(max),
    SetDescription nvarchar(500),
    EditFlag int,
    SetNote nvarchar(max)
)
GO

CREATE TABLE dbo.SystemSetExt (
    SetValue nvarchar(200),
    MstType int,
    MstIdx int,
    DepartmentNo nvarchar(200)
)
GO

CREATE TABLE dbo.SysUserLog (
    UserLogID int IDENTITY(1,1) PRIMARY KEY,
    UserNo nvarchar(200),
    LogDate datetime,
    LogLevelType int,
    MainKeyID int,
    SubKeyID int,
    LogContent nvarchar(max)
)
GO

CREATE TABLE dbo.SysWarningForm (
    WarningFormID int IDENTITY(1,1) PRIMARY KEY,
    ProjectNo nvarchar(200),
    WarningFormType int,
    WarningFormName nvarchar(500),
    WarningFormCode nvarchar(200),
    WarningFormStatus int,
    WarningFormLevel int,
    AcdHappenDate datetime,
    HandlerPersonNo nvarchar(200),
    HandlerDate datetime,
    HandlerNote nvarchar(max),
    WarningFormNote nvarchar(max),
    MakingPersonNo nvarchar(200),
    MakingDate datetime,
    LastPersonNo nvarchar(200),
    LastDate datetime,
    WareHouseNo nvarchar(200)
)
GO

CREATE TABLE dbo.SysWarningFormPic (
    WarningFormPicID int IDENTITY(1,1) PRIMARY KEY,
    WarningFormID int,
    PicDocumentNo nvarchar(200),
    PicFileName nvarchar(500),
    PicPath nvarchar(max),
    PicNote nvarchar(max),
    PicSize nvarchar(200),
    MakingDate datetime,
    MakingPersonNo nvarchar(200)
)
GO
