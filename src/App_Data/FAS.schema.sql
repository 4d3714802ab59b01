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
    IBTNo TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
CREATE TABLE INT_tMiscTxnDet (FASTxnID TEXT REFERENCES INT_tMiscTxnHdr(FASTxnID), SlNo INTEGER, TxnType TEXT, TxnCyID TEXT, ValueDt TEXT,
    DBrID TEXT, BrID TEXT, DPrdID TEXT, PrdID TEXT, DGlHeadID TEXT, GlHeadID TEXT, DAcctID TEXT, AcctID TEXT, DrAmt REAL, CrAmt REAL,
    Narration TEXT, TxnInsGrpSlNo TEXT, TxnIDHdr TEXT, OptnType TEXT, OptnTypeID TEXT, OptnID TEXT, TTNDAcctlsas TEXT,
    PRIMARY KEY (FASTxnID, SlNo));

-- OM: UL_BOEntry_Add
-- Business operation entries (an instrument issued against an opposite branch/account): one row an entry (key
-- InsGrpID, a running number; RecStatus F draft, U unauthorised, A authorised, R rejected) and the rows of its
-- grid of transactions (SlNo 1, 2, ...).
CREATE TABLE INT_tBOEntry (InsGrpID TEXT PRIMARY KEY, BusnDt TEXT, HeadType TEXT, OppBrId TEXT, DOppBrId TEXT, OppAcctId TEXT,
    DOppAcctId TEXT, OppOprID TEXT, DOppOprID TEXT, OppPrdId TEXT, InstrNo TEXT, InstrDt TEXT, DrawnBr TEXT, DDrawnBr TEXT,
    Favouring TEXT, DDAmount REAL, CommAmount REAL, ServiceTax REAL, ChequeNo TEXT, ChequeDt TEXT, Narration TEXT,
    RecStatus TEXT, CreatedBy TEXT, CreatedDt TEXT, ModifiedBy TEXT, ModifiedDt TEXT, AuthBy TEXT, AuthDt TEXT);
CREATE TABLE INT_tBOEntryDet (InsGrpID TEXT REFERENCES INT_tBOEntry(InsGrpID), SlNo INTEGER, HeadType TEXT, OppBrId TEXT,
    OppAcctId TEXT, OppOprID TEXT, DDAmount REAL, CommAmount REAL, ServiceTax REAL, Narration TEXT, PRIMARY KEY (InsGrpID, SlNo));

-- OM: UL_IBTMiscTran_Add, UL_IBTMiscTran_View
-- They keep their vouchers in INT_tMiscTxnHdr/INT_tMiscTxnDet above (VchType IBT); the header's IBTNo (the IBT
-- number) was added to its CREATE above.
