-- Tables of the entry screens' object managers. A record table holds the screen's key fields, its other
-- columns and its state (RecStatus D draft, U unauthorised, A authorised, R rejected; ModifiedBy, ModifiedDate);
-- a grid's rows sit in their own table under the record's key, numbered by RowNo.

-- Business operations (BOENT)
CREATE TABLE SAM_tBusnsOprtnMst (
    OprtnId varchar(50) NOT NULL,
    DPrdID varchar(200) NULL,
    PrdID varchar(50) NULL,
    OprtnName varchar(200) NULL,
    DOprtnTypeID varchar(200) NULL,
    OprtnTypeID varchar(50) NULL,
    OprtnType varchar(200) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (OprtnId)
)
GO
-- Grid OperationDetails
CREATE TABLE SAM_tBusnsOprtnDetls (
    OprtnId varchar(50) NOT NULL,
    RowNo int NOT NULL,
    OptnID varchar(50) NULL,
    GLHeadId varchar(50) NULL,
    GLHeadName varchar(200) NULL,
    GLHeadIdCD varchar(10) NULL,
    SeqNo varchar(10) NULL,
    OptnTypeId varchar(50) NULL,
    OptnType varchar(200) NULL,
    WaiveAllowed varchar(1) NULL,
    [Default] varchar(1) NULL,
    MainHead varchar(1) NULL,
    PRIMARY KEY (OprtnId, RowNo)
)
GO
-- Grid SettlementDetails
CREATE TABLE SAM_tBusnsSetlmntOptns (
    OprtnId varchar(50) NOT NULL,
    RowNo int NOT NULL,
    SetlmntId varchar(50) NULL,
    SetlmntName varchar(200) NULL,
    SNo varchar(10) NULL,
    GLHeadId_SAM_tBusnsSetlmntOptns varchar(50) NULL,
    GLHeadIdCD_SAM_tBusnsSetlmntOptns varchar(10) NULL,
    GLHeadGrp varchar(200) NULL,
    IDHId varchar(50) NULL,
    VchType varchar(50) NULL,
    WaiveAllowed_SAM_tBusnsSetlmntOptns varchar(1) NULL,
    Default_SAM_tBusnsSetlmntOptns varchar(1) NULL,
    HOApprvYN varchar(1) NULL,
    PRIMARY KEY (OprtnId, RowNo)
)
GO
-- Business rule links (BRLNK)
CREATE TABLE FRW_tBRuleLnk (
    CallerType varchar(50) NOT NULL,
    CallerTypeId varchar(50) NOT NULL,
    DCallerType varchar(200) NULL,
    DCallerTypeId varchar(200) NULL,
    DBruleId varchar(200) NULL,
    BruleId varchar(50) NULL,
    DSuccessAction varchar(200) NULL,
    SuccessAction varchar(200) NULL,
    DFailureAction varchar(200) NULL,
    FailureAction varchar(200) NULL,
    ChkOrder float NULL,
    Operation varchar(50) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (CallerType, CallerTypeId)
)
GO
-- Grid GRDBRDetails
CREATE TABLE FRW_tBRuleLnkDetl (
    CallerType varchar(50) NOT NULL,
    CallerTypeId varchar(50) NOT NULL,
    RowNo int NOT NULL,
    BruleId varchar(50) NULL,
    DBruleId varchar(200) NULL,
    SuccessAction varchar(200) NULL,
    FailureAction varchar(200) NULL,
    ChkOrder float NULL,
    Operation varchar(50) NULL,
    PRIMARY KEY (CallerType, CallerTypeId, RowNo)
)
GO
-- Business rules (BRULE)
CREATE TABLE FRW_tBusnsRulesEnt (
    BRuleId varchar(50) NOT NULL,
    DBRuleId varchar(200) NULL,
    Description varchar(200) NULL,
    DSuccessMsgId varchar(200) NULL,
    SuccessMsgId varchar(50) NULL,
    SuccessMsgFlds varchar(200) NULL,
    DFailureMsgId varchar(200) NULL,
    FailureMsgId varchar(50) NULL,
    FailureMsgFlds varchar(200) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (BRuleId)
)
GO
-- Grid GRDSubRules
CREATE TABLE FRW_tBusnsSubRules (
    BRuleId varchar(50) NOT NULL,
    RowNo int NOT NULL,
    DSubRuleId varchar(200) NULL,
    SubRuleId varchar(50) NULL,
    SPName varchar(200) NULL,
    oprtr varchar(10) NULL,
    LoprtndType varchar(10) NULL,
    LoprtndFldName varchar(200) NULL,
    LoprtndPath varchar(200) NULL,
    RoprtndType varchar(10) NULL,
    RoprtndFldName varchar(200) NULL,
    RoprtndPath varchar(200) NULL,
    SeqOrder float NULL,
    DataType varchar(50) NULL,
    LKeyField varchar(200) NULL,
    LKeyFieldSchema varchar(200) NULL,
    RKeyField varchar(200) NULL,
    RKeyFieldSchema varchar(200) NULL,
    SuccessKeyField varchar(200) NULL,
    NotOperator varchar(10) NULL,
    IsPrevWhere varchar(10) NULL,
    PRIMARY KEY (BRuleId, RowNo)
)
GO
-- Sequences (SEQCR)
CREATE TABLE SAM_tSeqInitial (
    Purpose varchar(50) NOT NULL,
    DPurpose varchar(200) NULL,
    Location varchar(50) NULL,
    InitialVal float NULL,
    CurrentVal float NULL,
    Prefix varchar(20) NULL,
    Sufix varchar(20) NULL,
    IncBy float NULL,
    Maximum float NULL,
    PresentYear varchar(10) NULL,
    PresentMonth varchar(10) NULL,
    FormatDigit float NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (Purpose)
)
GO
-- Grid GRDItems
CREATE TABLE SAM_tSeqInitialItems (
    Purpose varchar(50) NOT NULL,
    RowNo int NOT NULL,
    Location varchar(50) NULL,
    PresentYear varchar(10) NULL,
    PresentMonth varchar(10) NULL,
    CurrentVal float NULL,
    PRIMARY KEY (Purpose, RowNo)
)
GO
-- Screen to operation mapping (UIMAP)
CREATE TABLE SAM_tBusnsOprtnUIMapng (
    ScrId varchar(50) NOT NULL,
    DScrId varchar(200) NULL,
    ShowApprop varchar(1) NULL,
    WOAcct varchar(1) NULL,
    ChlnPrnt varchar(1) NULL,
    AutoCr varchar(1) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (ScrId)
)
GO
-- Grid Details
CREATE TABLE SAM_tUIMapping (
    ScrId varchar(50) NOT NULL,
    RowNo int NOT NULL,
    Pk_Id varchar(50) NULL,
    OprtnId varchar(50) NULL,
    OprtnName varchar(200) NULL,
    OptnID varchar(50) NULL,
    GLHeadName varchar(200) NULL,
    SetlmntId varchar(50) NULL,
    SetlmntGlHeadName varchar(200) NULL,
    PRIMARY KEY (ScrId, RowNo)
)
GO
-- User leave block and unblock (ULBLK, ULUBK; DETAIL table "Table")
CREATE TABLE SAM_tUsrLeaveBlock (
    UsrID varchar(50) NOT NULL,
    DUsrID varchar(200) NULL,
    UsrName varchar(200) NULL,
    DEmpId varchar(200) NULL,
    EmpId varchar(50) NULL,
    DBrId varchar(200) NULL,
    BrId varchar(50) NULL,
    DDefaultRoleId varchar(200) NULL,
    DefaultRoleId varchar(50) NULL,
    FromDate varchar(30) NULL,
    ToDate varchar(30) NULL,
    BlockStatus varchar(50) NULL,
    Blocked varchar(1) NULL,
    KeyFields varchar(200) NULL,
    HDU_PK_ID varchar(50) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (UsrID)
)
GO
-- Screen time restriction (SCRTR)
CREATE TABLE SAM_tScrTimeRstrctHdr (
    Menu_Id varchar(50) NOT NULL,
    DMenu_Id varchar(200) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (Menu_Id)
)
GO
-- Grid Address
CREATE TABLE SAM_tScrTimeRstrctDetl (
    Menu_Id varchar(50) NOT NULL,
    RowNo int NOT NULL,
    SundayStartTime varchar(10) NULL,
    SundayEndTime varchar(10) NULL,
    MondayStartTime varchar(10) NULL,
    MondayEndTime varchar(10) NULL,
    TuesdayStartTime varchar(10) NULL,
    TuesdayEndTime varchar(10) NULL,
    WednesdayStartTime varchar(10) NULL,
    WednesdayEndTime varchar(10) NULL,
    ThursdayStartTime varchar(10) NULL,
    ThursdayEndTime varchar(10) NULL,
    FridayStartTime varchar(10) NULL,
    FridayEndTime varchar(10) NULL,
    SaturdayStartTime varchar(10) NULL,
    SaturdayEndTime varchar(10) NULL,
    PRIMARY KEY (Menu_Id, RowNo)
)
GO
-- The day times of the screen (the one-row table of the entry page)
CREATE TABLE SAM_tScrTimeRstrctDays (
    Menu_Id varchar(50) NOT NULL,
    SundayStartTime varchar(10) NULL,
    SundayEndTime varchar(10) NULL,
    MondayStartTime varchar(10) NULL,
    MondayEndTime varchar(10) NULL,
    TuesdayStartTime varchar(10) NULL,
    TuesdayEndTime varchar(10) NULL,
    WednesdayStartTime varchar(10) NULL,
    WednesdayEndTime varchar(10) NULL,
    ThursdayStartTime varchar(10) NULL,
    ThursdayEndTime varchar(10) NULL,
    FridayStartTime varchar(10) NULL,
    FridayEndTime varchar(10) NULL,
    SaturdayStartTime varchar(10) NULL,
    SaturdayEndTime varchar(10) NULL,
    PRIMARY KEY (Menu_Id)
)
GO
-- User time restriction (UTRST)
CREATE TABLE SAM_tUsrTimeRstrct_h (
    UsrId varchar(50) NOT NULL,
    DUsrId varchar(200) NULL,
    AllowHolidayAccess varchar(1) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (UsrId)
)
GO
-- Grid ADDRESS
CREATE TABLE SAM_tUsrTimeRstrct_d (
    UsrId varchar(50) NOT NULL,
    RowNo int NOT NULL,
    SundayStartTime varchar(10) NULL,
    SundayEndTime varchar(10) NULL,
    MondayStartTime varchar(10) NULL,
    MondayEndTime varchar(10) NULL,
    TuesdayStartTime varchar(10) NULL,
    TuesdayEndTime varchar(10) NULL,
    WednesdayStartTime varchar(10) NULL,
    WednesdayEndTime varchar(10) NULL,
    ThursdayStartTime varchar(10) NULL,
    ThursdayEndTime varchar(10) NULL,
    FridayStartTime varchar(10) NULL,
    FridayEndTime varchar(10) NULL,
    SaturdayStartTime varchar(10) NULL,
    SaturdayEndTime varchar(10) NULL,
    PRIMARY KEY (UsrId, RowNo)
)
GO
-- The day times of the user (the one-row table of the entry page)
CREATE TABLE SAM_tUsrTimeRstrctDays (
    UsrId varchar(50) NOT NULL,
    SundayStartTime varchar(10) NULL,
    SundayEndTime varchar(10) NULL,
    MondayStartTime varchar(10) NULL,
    MondayEndTime varchar(10) NULL,
    TuesdayStartTime varchar(10) NULL,
    TuesdayEndTime varchar(10) NULL,
    WednesdayStartTime varchar(10) NULL,
    WednesdayEndTime varchar(10) NULL,
    ThursdayStartTime varchar(10) NULL,
    ThursdayEndTime varchar(10) NULL,
    FridayStartTime varchar(10) NULL,
    FridayEndTime varchar(10) NULL,
    SaturdayStartTime varchar(10) NULL,
    SaturdayEndTime varchar(10) NULL,
    PRIMARY KEY (UsrId)
)
GO
-- Branches (BRENT)
CREATE TABLE SAM_tBrMst (
    BrId varchar(50) NOT NULL,
    DBrId varchar(200) NULL,
    BrName varchar(200) NULL,
    AlterBrId varchar(50) NULL,
    BrType varchar(50) NULL,
    Category varchar(50) NULL,
    Grade varchar(50) NULL,
    TBAType varchar(50) NULL,
    IsParent varchar(50) NULL,
    HLevel varchar(50) NULL,
    LowLevel varchar(50) NULL,
    BrRefCode varchar(50) NULL,
    BrLimit varchar(50) NULL,
    BrLCy varchar(50) NULL,
    BrMICR varchar(50) NULL,
    StatutoryId varchar(50) NULL,
    BrManager varchar(200) NULL,
    Designation varchar(200) NULL,
    DtofBegin varchar(30) NULL,
    StatFlg varchar(50) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (BrId)
)
GO
-- Address of a branch (DETAIL table SAM_tAddDetl, column ADDRESS)
CREATE TABLE SAM_tAddDetl (
    BrId varchar(50) NOT NULL PRIMARY KEY,
    ADDRESS text NULL
)
GO
-- Charge to business operation links (CHGBO)
CREATE TABLE SAM_tChrgBOLnk (
    PrdID varchar(50) NOT NULL,
    PrdChrgID varchar(50) NOT NULL,
    DPrdID varchar(200) NULL,
    DPrdChrgID varchar(200) NULL,
    UIMapID varchar(50) NULL,
    DChrgBOID varchar(200) NULL,
    ChrgBOID varchar(50) NULL,
    AcctID varchar(50) NULL,
    AllowSingleTime varchar(1) NULL,
    IsAdjChrg varchar(1) NULL,
    AppAcctSPName varchar(200) NULL,
    YrsCalcSPName varchar(200) NULL,
    MnsCalcSPName varchar(200) NULL,
    AmtCalcSPName varchar(200) NULL,
    DaysCalcSPName varchar(200) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (PrdID, PrdChrgID)
)
GO
-- Grid ChrgDetls
CREATE TABLE SAM_tChrgBOLnkDetl (
    PrdID varchar(50) NOT NULL,
    PrdChrgID varchar(50) NOT NULL,
    RowNo int NOT NULL,
    ChargeId varchar(50) NULL,
    DChargeId varchar(200) NULL,
    PRIMARY KEY (PrdID, PrdChrgID, RowNo)
)
GO
-- Receipt and certificate marking (FMARK)
CREATE TABLE DEP_tDupCertDetl (
    BrID varchar(50) NOT NULL,
    PrdID varchar(50) NOT NULL,
    AcctID varchar(50) NOT NULL,
    DBrID varchar(200) NULL,
    DPrdID varchar(200) NULL,
    DAcctID varchar(200) NULL,
    CertType varchar(50) NULL,
    ReceiptNo varchar(50) NULL,
    EndDate varchar(30) NULL,
    CBOCertType varchar(50) NULL,
    CBOTaxReason varchar(50) NULL,
    CBOAutoMaturity varchar(50) NULL,
    Autoreneval varchar(50) NULL,
    Renevaltype varchar(50) NULL,
    leanmarking varchar(50) NULL,
    leanmarktype varchar(50) NULL,
    SubmissionDate varchar(30) NULL,
    SLAB1AMTFRM varchar(50) NULL,
    SLAB1AMTTO varchar(50) NULL,
    SLAB2AMTFRM varchar(50) NULL,
    SLAB2AMTTO varchar(50) NULL,
    SLAB1PERCENT varchar(50) NULL,
    SLAB2PERCENT varchar(50) NULL,
    TXTPAYTO varchar(200) NULL,
    TXTCertType varchar(50) NULL,
    TXTOLD_IFICCODE varchar(50) NULL,
    TXTOLD_BANKNAME varchar(200) NULL,
    TXTOLD_BRNAME varchar(200) NULL,
    TXTOLD_IFSCACCTID varchar(50) NULL,
    TXTIFSC varchar(50) NULL,
    TXTBankName varchar(200) NULL,
    TXTBrName varchar(200) NULL,
    TXTIFSCAcctID varchar(50) NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    PRIMARY KEY (BrID, PrdID, AcctID)
)
GO
-- Versions of records replaced or deleted through the screens (read back by History)
CREATE TABLE SAM_tRecHistory (
    HistId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    TableName varchar(50) NOT NULL,
    KeyValue varchar(200) NOT NULL,
    RecStatus char(1) NULL,
    ModifiedBy varchar(50) NULL,
    ModifiedDate varchar(30) NULL,
    HistDetail text NULL
)
GO
-- Drop-down list items by purpose: ItemText is shown, ItemValue is kept
CREATE TABLE SAM_tListItem (
    Purpose varchar(20) NOT NULL,
    SeqNo int NOT NULL,
    ItemText varchar(100) NOT NULL,
    ItemValue varchar(50) NOT NULL,
    PRIMARY KEY (Purpose, ItemValue)
)
GO
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('SAM', 1, 'Credit', 'C')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('SAM', 2, 'Debit', 'D')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CT', 1, 'Screen', 'S')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CT', 2, 'Service', 'V')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CT', 3, 'Batch', 'B')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPN', 1, 'Add', 'N')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPN', 2, 'Modify', 'M')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPN', 3, 'Delete', 'D')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPN', 4, 'Approve', 'A')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LT', 1, 'Constant', 'C')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LT', 2, 'Field', 'F')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LT', 3, 'Procedure', 'P')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPR', 1, 'Equal to', '=')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPR', 2, 'Not equal to', '<>')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPR', 3, 'Greater than', '>')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPR', 4, 'Less than', '<')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPR', 5, 'Greater or equal', '>=')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('OPR', 6, 'Less or equal', '<=')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('TAXEXMP', 1, 'Form 15G', '15G')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('TAXEXMP', 2, 'Form 15H', '15H')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('EXMPTYPE', 1, 'Senior citizen', 'SC')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('EXMPTYPE', 2, 'Income below taxable limit', 'BTL')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('AUTOMATURITY', 1, 'Yes', 'Y')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('AUTOMATURITY', 2, 'No', 'N')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LEAVEREASON', 1, 'Annual leave', 'AL')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LEAVEREASON', 2, 'Sick leave', 'SL')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LEAVEREASON', 3, 'Casual leave', 'CL')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('PDC', 1, 'Yes', 'Y')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('PDC', 2, 'No', 'N')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('BRTYPE', 1, 'Head office', 'HO')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('BRTYPE', 2, 'Branch', 'BR')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('BRTYPE', 3, 'Extension counter', 'EC')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CATEGORY', 1, 'Metropolitan', 'M')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CATEGORY', 2, 'Urban', 'U')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CATEGORY', 3, 'Semi-urban', 'S')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('CATEGORY', 4, 'Rural', 'R')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('GRADE', 1, 'Grade I', '1')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('GRADE', 2, 'Grade II', '2')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('GRADE', 3, 'Grade III', '3')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('TBATYPE', 1, 'Fully automated', 'F')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('TBATYPE', 2, 'Partly automated', 'P')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('TBATYPE', 3, 'Manual', 'N')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('ISPARENT', 1, 'Yes', 'Y')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('ISPARENT', 2, 'No', 'N')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LOWLEVEL', 1, 'Yes', 'Y')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('LOWLEVEL', 2, 'No', 'N')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('BRLCY', 1, 'Indian rupee', 'INR')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('BRLCY', 2, 'US dollar', 'USD')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('BRLCY', 3, 'Euro', 'EUR')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('STATFLG', 1, 'Active', 'A')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('STATFLG', 2, 'Inactive', 'I')
INSERT INTO SAM_tListItem (Purpose, SeqNo, ItemText, ItemValue) VALUES ('STATFLG', 3, 'Closed', 'C')
GO
