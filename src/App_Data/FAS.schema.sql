-- FAS data store (SQLite). DAComCon creates App_Data/FAS.db from this file and FAS.seed.sql when it is absent.

-- Sign-in: users, their job role and branch.
CREATE TABLE SAM_tBranch (BrId TEXT PRIMARY KEY, BrName TEXT, BnkName TEXT, CmpName TEXT, BusnsDt TEXT, BrCyId TEXT, DefLangId TEXT);
CREATE TABLE SAM_tUser (UsrId TEXT PRIMARY KEY, UsrName TEXT, Pwd TEXT NOT NULL, JobRole TEXT NOT NULL, BrId TEXT REFERENCES SAM_tBranch(BrId), LangId TEXT);
CREATE TABLE SAM_tProduct (PrdId TEXT PRIMARY KEY, PrdName TEXT);

-- The menu: one row a screen (MnuType 'S') under the main menu (MnuType 'M'), and which job role may open which row.
CREATE TABLE SAM_tMenu (MId TEXT PRIMARY KEY, ParentMId TEXT, ScrId TEXT, MenuName TEXT, MenuPath TEXT, Link TEXT, MnuType TEXT, Acronym TEXT, ScrType TEXT, SortOrder INTEGER);
CREATE TABLE SAM_tRoleMenu (JobRole TEXT, MId TEXT REFERENCES SAM_tMenu(MId), AccessRights TEXT, PRIMARY KEY (JobRole, MId));

-- Combo items by purpose (TXNTYP, CY, ...), captions and messages by key, language and type, the audit trail.
CREATE TABLE FRW_tListItem (Purpose TEXT, ItemText TEXT, ItemValue TEXT, SortOrder INTEGER);
CREATE TABLE FRW_tResource (ResKey TEXT, LangId TEXT, ResType TEXT, ResValue TEXT, PRIMARY KEY (ResKey, LangId, ResType));
-- The last running number OM_Base gave in a table (DbTable): a number once given is not given again.
CREATE TABLE FRW_tRunNo (DbTable TEXT PRIMARY KEY, LastNo INTEGER);
CREATE TABLE FRW_tAuditTrail (AuditId INTEGER PRIMARY KEY AUTOINCREMENT, UnqId TEXT, AuditType TEXT, UsrId TEXT, ScrId TEXT, AuditDt TEXT, Action TEXT, LoggedAt TEXT);

-- OM: UL_MiscTrans_Add_CRV
-- Vouchers: one header row a voucher (key FASTxnID, a running number; VchType the screen that made it, CRV a cash
-- receipt voucher; RecStatus F draft, U unauthorised, A authorised, R rejected) and its lines (SlNo 1, 2, ...).
CREATE TABLE INT_tMiscTxnHdr (FASTxnID TEXT PRIMARY KEY, VchType TEXT, IsRvrsl TEXT, BusnDt TEXT, InsGrpID TEXT, TTNDAcctlsas TEXT, cashamt TEXT,
    InstrTyp TEXT, InstrNo DOUBLE, InstrAmt DOUBLE, InstrDt TEXT, DrawnBnk TEXT, DrawnBr TEXT, ChequeNo DOUBLE, preadvpay TEXT, EMICHG TEXT,
    Attach TEXT, TXTtrBrID TEXT, TXTTrnACNo TEXT, TXTCHQSlNo TEXT, TXTCHQNo TEXT, TTDCHQDt TEXT, TXTInFavour TEXT,
    IBTNo TEXT,
    -- OM: UL_MiscTrans_Add_BPVSO, UL_MiscTrans_BRV_AddSO, UL_MiscTrans_SO_Add, UL_ServiceTaxTxn, UL_ServiceTaxTxn_AddCPV, UL_ServiceTaxTxn_SO:
    -- the service tax/TDS fields of their headers (cheque, instrument and attachment as above), named as their datasets name them.
    BrID1 TEXT, PrdID1 TEXT, AcctID1 TEXT, GLHeadID1 TEXT, DBrID1 TEXT, DStCode TEXT, DPrdID1 TEXT, DAcctID1 TEXT, DGLHeadID1 TEXT,
    STApp TEXT, STRegNo TEXT, STPercent TEXT, STAmt TEXT, STEligiblePercentage TEXT, STGrossAmt TEXT, TDSApp TEXT, TDSPanNo TEXT,
    TDSPercent TEXT, TDSAmt TEXT, Narration1 TEXT, TLimit TEXT, TCumAmt TEXT, TXTLtaxGLamt TEXT, TXTLtaxGL TEXT, StCode TEXT, GSTNo TEXT, GST TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
CREATE TABLE INT_tMiscTxnDet (FASTxnID TEXT REFERENCES INT_tMiscTxnHdr(FASTxnID), SlNo INTEGER, TxnType TEXT, TxnCyID TEXT, ValueDt TEXT,
    DBrID TEXT, BrID TEXT, DPrdID TEXT, PrdID TEXT, DGlHeadID TEXT, GlHeadID TEXT, DAcctID TEXT, AcctID TEXT, DrAmt DOUBLE, CrAmt DOUBLE,
    Narration TEXT, TxnInsGrpSlNo TEXT, TxnIDHdr TEXT, OptnType TEXT, OptnTypeID TEXT, OptnID TEXT, TTNDAcctlsas TEXT, EMICHG TEXT,
    PRIMARY KEY (FASTxnID, SlNo));

-- OM: UL_MiscTrans_BRV_Add
-- Bank receipt vouchers (VchType BRV) are kept in INT_tMiscTxnHdr/Det; the header's instrument columns (InstrTyp ..
-- ChequeNo) above are theirs.

-- OM: UL_MiscTrans_BRV_AddRO
-- Its bank receipt vouchers (VchType BRV) keep the attached office note's file name in INT_tMiscTxnHdr.Attach.

-- OM: UL_MiscTrans_BRV_Add_bulk
-- Its bank receipt vouchers (VchType BRV) keep prepayment or advance payment in INT_tMiscTxnHdr.preadvpay and each
-- line's EMI change in INT_tMiscTxnDet.EMICHG.

-- OM: UL_MiscTrans_Add_bulk
-- Miscellaneous transaction vouchers in bulk (VchType MISC) in INT_tMiscTxnHdr/Det, with Attach, preadvpay and EMICHG.

-- OM: UL_MiscTrans_Add_CRV_bulk
-- Cash receipt vouchers saved in bulk (VchType CRV) use INT_tMiscTxnHdr.preadvpay and INT_tMiscTxnHdr.EMICHG (one EMI change a
-- voucher here, where UL_MiscTrans_Add_bulk and UL_MiscTrans_BRV_Add_bulk keep one a line).
-- OM: UL_ReadyForEOD_Add
-- A branch made ready for a day end (key BrID, BusnsDt the branch's business date, Freq of list FREQ).
CREATE TABLE FAS_tReadyForEOD (BrID TEXT, BusnsDt TEXT, Freq TEXT, DBrID TEXT, OprBrID TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT,
    PRIMARY KEY (BrID, BusnsDt, Freq));

-- OM: UL_EODLog_Add
-- The EOD log: one row a day end run of a branch, frequency (ExecTime, list FREQ) and business date.
CREATE TABLE FAS_tEODLog (BrId TEXT, ExecTime TEXT, BusnsDt TEXT, Status TEXT, ExecBy TEXT, ExecDt TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT,
    PRIMARY KEY (BrId, ExecTime, BusnsDt));
-- OM: UL_TaskEntity_Add (and UL_TaskEntity_View)
-- Tasks: one row a task (key TaskId as typed; TaskType SP stored procedure with its SP name QryTxt, CM component
-- with its path, names and return type) and its parameters (SlNo 1, 2, ...; PrmId the parameter's id, OptionalPrm and
-- OutputPrm Y/N).
CREATE TABLE FAS_tTaskEntity (TaskId TEXT PRIMARY KEY, TaskName TEXT, BasedOn TEXT, TaskType TEXT, QryTxt TEXT, Path TEXT, CompName TEXT,
    CompNameSpace TEXT, CompClass TEXT, CompFnName TEXT, CompFnRtnType TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
CREATE TABLE FAS_tTaskPrmEntity (TaskId TEXT REFERENCES FAS_tTaskEntity(TaskId), SlNo INTEGER, PrmId TEXT, PrmName TEXT, PrmType TEXT,
    OptionalPrm TEXT, OutputPrm TEXT, PRIMARY KEY (TaskId, SlNo));

-- OM: UL_TaskBrLink_Add (and UL_TaskBrLink_View)
-- The tasks a branch runs at an execution time (key BrId + ExecTime; FreqDet the frequency details) and the tasks
-- (SlNo 1, 2, ...): a task entity, its purpose, start and end dates, sequence number, predecessor and successor.
CREATE TABLE FAS_tTaskBrLink (BrId TEXT, ExecTime TEXT, DBrId TEXT, FreqDet TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT, PRIMARY KEY (BrId, ExecTime));
CREATE TABLE FAS_tTaskBrLinkDet (BrId TEXT, ExecTime TEXT, SlNo INTEGER, TaskId TEXT REFERENCES FAS_tTaskEntity(TaskId), DTaskId TEXT, Purpose TEXT,
    StartDt TEXT, EndDt TEXT, SeqNo INTEGER, Predec INTEGER, Success INTEGER, PRIMARY KEY (BrId, ExecTime, SlNo));

-- OM: UL_BrTaskPrmLink_Add (and UL_BrTaskPrmLink_View)
-- The values of a task's parameters for a branch and an execution time (key BrId + ExecTime + TaskId; TskBrLnk_FK
-- the SlNo of the task's row in FAS_tTaskBrLinkDet) and the values (SlNo 1, 2, ...; PrmId a parameter of the task).
CREATE TABLE FAS_tTaskPrmLink (BrId TEXT, ExecTime TEXT, TaskId TEXT REFERENCES FAS_tTaskEntity(TaskId), DBrId TEXT, DTaskId TEXT, TskBrLnk_FK TEXT, Note TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT, PRIMARY KEY (BrId, ExecTime, TaskId));
CREATE TABLE FAS_tTaskPrmLinkDet (BrId TEXT, ExecTime TEXT, TaskId TEXT, SlNo INTEGER, PrmId TEXT, PrmName TEXT, Prmvalue TEXT, OptionalPrm TEXT,
    OutputPrm TEXT, PRIMARY KEY (BrId, ExecTime, TaskId, SlNo));
-- OM: UL_MiscTrans_Add_CPV
-- Cash payment vouchers are kept in INT_tMiscTxnHdr / INT_tMiscTxnDet above, VchType CPV.

-- OM: UL_MiscTrans_Add_CPVSO
-- Its vouchers are kept in INT_tMiscTxnHdr / INT_tMiscTxnDet above, VchType CPVSO.

-- OM: UL_MiscTrans_Add_CPVST
-- Its OM is OM_MiscTrans_CPV: cash payment vouchers in INT_tMiscTxnHdr / INT_tMiscTxnDet above, VchType CPV.

-- OM: UL_MiscTrans_Add_CRVSO
-- Its vouchers are kept in INT_tMiscTxnHdr / INT_tMiscTxnDet above, VchType CRVSO.

-- OM: UL_MiscTrans_Add_TDSCredit
-- TDS credit vouchers are kept in INT_tMiscTxnHdr / INT_tMiscTxnDet above, VchType TDS; INT_tMiscTxnHdr.Attach is the
-- file name of the office note attached to the voucher (in the folder OfficeNoteAttach).
-- OM: UL_MiscTrans_Add, UL_MiscTrans_Add_BPV, UL_MiscTrans_Add_BPVRO, UL_MiscTrans_View
-- They keep their vouchers in INT_tMiscTxnHdr/INT_tMiscTxnDet above (VchType MTV, BPV, BPVRO); the header's
-- Attach (the office note of UL_MiscTrans_Add) and the cheque columns TXTtrBrID..TXTInFavour (the bank payment
-- vouchers) are among its columns above.
-- OM: UL_GLHeadCode_Add
-- GL heads (key GLHeadId as typed; TopLvlHeadId the head it sits under; flags Y/N; CatgId and BALCATGID its category
-- and balance sheet category of FAS_tGLCatgMst) and the category master.
CREATE TABLE FAS_tGLCatgMst (CatgId TEXT PRIMARY KEY, CatgName TEXT);
CREATE TABLE FAS_tGLHead (GLHeadId TEXT PRIMARY KEY, HeadName TEXT, HeadType TEXT, HeadCatg TEXT, TopLvlHeadId TEXT, PostedHead TEXT,
    DirectPosting TEXT, MultiCyId TEXT, CyId TEXT, HasLwLvl TEXT, CatgId TEXT, BALCATGID TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
-- OM: UL_BOEntry_Add
-- Business operation entries (an instrument issued against an opposite branch/account): one row an entry (key
-- InsGrpID, a running number; RecStatus F draft, U unauthorised, A authorised, R rejected) and the rows of its
-- grid of transactions (SlNo 1, 2, ...).
CREATE TABLE INT_tBOEntry (InsGrpID TEXT PRIMARY KEY, BusnDt TEXT, HeadType TEXT, OppBrId TEXT, DOppBrId TEXT, OppAcctId TEXT,
    DOppAcctId TEXT, OppOprID TEXT, DOppOprID TEXT, OppPrdId TEXT, InstrNo TEXT, InstrDt TEXT, DrawnBr TEXT, DDrawnBr TEXT,
    Favouring TEXT, DDAmount DOUBLE, CommAmount DOUBLE, ServiceTax DOUBLE, ChequeNo TEXT, ChequeDt TEXT, Narration TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
CREATE TABLE INT_tBOEntryDet (InsGrpID TEXT REFERENCES INT_tBOEntry(InsGrpID), SlNo INTEGER, HeadType TEXT, OppBrId TEXT,
    OppAcctId TEXT, OppOprID TEXT, DDAmount DOUBLE, CommAmount DOUBLE, ServiceTax DOUBLE, Narration TEXT, PRIMARY KEY (InsGrpID, SlNo));

-- OM: UL_IBTMiscTran_Add, UL_IBTMiscTran_View
-- They keep their vouchers in INT_tMiscTxnHdr/INT_tMiscTxnDet above (VchType IBT); the header's IBTNo (the IBT
-- number) is among its columns above.
