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
CREATE TABLE FRW_tAuditTrail (AuditId INTEGER PRIMARY KEY AUTOINCREMENT, UnqId TEXT, AuditType TEXT, UsrId TEXT, ScrId TEXT, AuditDt TEXT, Action TEXT, LoggedAt TEXT);

-- OM: UL_MiscTrans_Add_CRV
-- Vouchers: one header row a voucher (key FASTxnID, a running number; VchType the screen that made it, CRV a cash
-- receipt voucher; RecStatus F draft, U unauthorised, A authorised, R rejected) and its lines (SlNo 1, 2, ...).
CREATE TABLE INT_tMiscTxnHdr (FASTxnID TEXT PRIMARY KEY, VchType TEXT, IsRvrsl TEXT, BusnDt TEXT, InsGrpID TEXT, TTNDAcctlsas TEXT, cashamt TEXT,
    -- OM: UL_MiscTrans_Add_BPVSO, UL_MiscTrans_BRV_AddSO, UL_MiscTrans_SO_Add, UL_ServiceTaxTxn, UL_ServiceTaxTxn_AddCPV, UL_ServiceTaxTxn_SO:
    -- the cheque/instrument, attachment and service tax/TDS fields of their headers, named as their datasets name them.
    TXTtrBrID TEXT, TXTTrnACNo TEXT, TXTCHQSlNo TEXT, TXTCHQNo TEXT, TTDCHQDt TEXT, TXTInFavour TEXT,
    InstrTyp TEXT, InstrNo TEXT, InstrAmt TEXT, InstrDt TEXT, DrawnBnk TEXT, DrawnBr TEXT, ChequeNo TEXT, Attach TEXT,
    BrID1 TEXT, PrdID1 TEXT, AcctID1 TEXT, GLHeadID1 TEXT, DBrID1 TEXT, DStCode TEXT, DPrdID1 TEXT, DAcctID1 TEXT, DGLHeadID1 TEXT,
    STApp TEXT, STRegNo TEXT, STPercent TEXT, STAmt TEXT, STEligiblePercentage TEXT, STGrossAmt TEXT, TDSApp TEXT, TDSPanNo TEXT,
    TDSPercent TEXT, TDSAmt TEXT, Narration1 TEXT, TLimit TEXT, TCumAmt TEXT, TXTLtaxGLamt TEXT, TXTLtaxGL TEXT, StCode TEXT, GSTNo TEXT, GST TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
CREATE TABLE INT_tMiscTxnDet (FASTxnID TEXT REFERENCES INT_tMiscTxnHdr(FASTxnID), SlNo INTEGER, TxnType TEXT, TxnCyID TEXT, ValueDt TEXT,
    DBrID TEXT, BrID TEXT, DPrdID TEXT, PrdID TEXT, DGlHeadID TEXT, GlHeadID TEXT, DAcctID TEXT, AcctID TEXT, DrAmt REAL, CrAmt REAL,
    Narration TEXT, TxnInsGrpSlNo TEXT, TxnIDHdr TEXT, OptnType TEXT, OptnTypeID TEXT, OptnID TEXT, TTNDAcctlsas TEXT,
    PRIMARY KEY (FASTxnID, SlNo));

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
