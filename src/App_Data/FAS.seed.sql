-- Seed data of the FAS data store (see FAS.schema.sql).
INSERT INTO SAM_tBranch VALUES ('001', 'Head Office', 'Welnono Bank', 'Welnono Finance Ltd', '14/12/2026', 'INR', 'EN');
INSERT INTO SAM_tUser VALUES ('admin', 'Administrator', 'admin123', 'ADMIN', '001', 'EN');
INSERT INTO SAM_tUser VALUES ('clerk', 'Counter Clerk', 'clerk123', 'CLERK', '001', 'EN');
INSERT INTO SAM_tProduct VALUES ('FAS', 'Finance Accounting System');

INSERT INTO SAM_tMenu VALUES ('FAS', '', 'UI_MainMenu', 'Main Menu', 'FAS', '/UI_MainMenu.aspx', 'M', 'MM', 'N', 0);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS', 'NMDVZCAPRFHGULE');
INSERT INTO SAM_tRoleMenu VALUES ('CLERK', 'FAS', 'V');

INSERT INTO FRW_tListItem VALUES ('CY', 'Indian Rupee', 'INR', 1);
INSERT INTO FRW_tListItem VALUES ('CY', 'US Dollar', 'USD', 2);

-- start: sign-in and menu
-- The message of the menu-rights check (WELNONO.SAM.ClsSecurity.FuncisMnuValid).
INSERT INTO FRW_tResource VALUES ('SAM_MnuNotAllowed', 'EN', 'MSG', 'You are not allowed to open this screen.');

-- OM: UL_MiscTrans_Add_CRV
INSERT INTO SAM_tMenu VALUES ('FAS101', 'FAS', 'UL_MiscTrans_Add_CRV', 'Cash Receipt Voucher', 'FAS > Cash Receipt Voucher', '/UL_MiscTrans_Add_CRV.aspx', 'S', 'CRV', 'N', 10);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS101', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS101_PGCaption', 'EN', 'CAPTION', 'Cash Receipt Voucher');
INSERT INTO FRW_tListItem VALUES ('TXNTYP', 'Credit', 'C', 1);
INSERT INTO FRW_tListItem VALUES ('TXNTYP', 'Debit', 'D', 2);
-- Messages of the OM (OM_Base: OM0nn; the cash receipt voucher: OMCRVnn). {0} a key or caption, {1} a line number.
INSERT INTO FRW_tResource VALUES ('OM001', 'EN', 'MSG', '{0} is required.');
INSERT INTO FRW_tResource VALUES ('OM002', 'EN', 'MSG', 'No record found for {0}.');
INSERT INTO FRW_tResource VALUES ('OM003', 'EN', 'MSG', 'Record {0} already exists.');
INSERT INTO FRW_tResource VALUES ('OM004', 'EN', 'MSG', 'Record {0} saved; it awaits authorisation.');
INSERT INTO FRW_tResource VALUES ('OM005', 'EN', 'MSG', 'Record {0} saved as a draft.');
INSERT INTO FRW_tResource VALUES ('OM006', 'EN', 'MSG', 'Record {0} deleted.');
INSERT INTO FRW_tResource VALUES ('OM007', 'EN', 'MSG', 'Record {0} authorised.');
INSERT INTO FRW_tResource VALUES ('OM008', 'EN', 'MSG', 'Record {0} rejected.');
INSERT INTO FRW_tResource VALUES ('OM009', 'EN', 'MSG', 'No draft found for {0}.');
INSERT INTO FRW_tResource VALUES ('OM010', 'EN', 'MSG', 'No unauthorised record found for {0}.');
INSERT INTO FRW_tResource VALUES ('OM011', 'EN', 'MSG', 'There is no draft to open.');
INSERT INTO FRW_tResource VALUES ('OM012', 'EN', 'MSG', 'This action is not available on this screen.');
INSERT INTO FRW_tResource VALUES ('OM013', 'EN', 'MSG', 'There is no unauthorised record to open.');
INSERT INTO FRW_tResource VALUES ('OMCRV01', 'EN', 'MSG', 'Select the Transaction Type of line {1}.');
INSERT INTO FRW_tResource VALUES ('OMCRV02', 'EN', 'MSG', 'Select the Currency ID of line {1}.');
INSERT INTO FRW_tResource VALUES ('OMCRV03', 'EN', 'MSG', 'Enter the GL Head ID or the Account ID of line {1}.');
INSERT INTO FRW_tResource VALUES ('OMCRV04', 'EN', 'MSG', 'The amount of line {1} must be greater than zero.');

-- OM: UL_GLHeadCode_Add
INSERT INTO SAM_tMenu VALUES ('FAS130', 'FAS', 'UL_GLHeadCode_Add', 'GL Head Code', 'FAS > GL Head Code', '/UL_GLHeadCode_Add.aspx', 'S', 'GLH', 'N', 30);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS130', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS130_PGCaption', 'EN', 'CAPTION', 'Head Code Creation');
INSERT INTO FRW_tListItem VALUES ('HDCTG', 'Asset', 'A', 1);
INSERT INTO FRW_tListItem VALUES ('HDCTG', 'Liability', 'L', 2);
INSERT INTO FRW_tListItem VALUES ('HDCTG', 'Income', 'I', 3);
INSERT INTO FRW_tListItem VALUES ('HDCTG', 'Expenditure', 'E', 4);
INSERT INTO FAS_tGLCatgMst VALUES ('CA', 'Current Assets');
INSERT INTO FAS_tGLCatgMst VALUES ('CL', 'Current Liabilities');
INSERT INTO FAS_tGLCatgMst VALUES ('BSA', 'Balance Sheet - Assets');
INSERT INTO FAS_tGLCatgMst VALUES ('BSL', 'Balance Sheet - Liabilities');
INSERT INTO FAS_tGLCatgMst VALUES ('PL', 'Profit and Loss');
INSERT INTO FAS_tGLHead VALUES ('GL000', 'Cash and Bank', 'D', 'A', '', 'N', 'N', 'Y', '', 'Y', 'CA', 'BSA', 'A', 'admin', '01/12/2026 09:00:00', '', '', 'admin', '01/12/2026 09:00:00');
INSERT INTO FAS_tGLHead VALUES ('GL100', 'Cash in Hand', 'D', 'A', 'GL000', 'Y', 'Y', 'N', 'INR', 'N', 'CA', 'BSA', 'A', 'admin', '01/12/2026 09:00:00', '', '', 'admin', '01/12/2026 09:00:00');
INSERT INTO FAS_tGLHead VALUES ('GL200', 'Sundry Creditors', 'C', 'L', '', 'Y', 'Y', 'N', 'INR', 'N', 'CL', 'BSL', 'A', 'admin', '01/12/2026 09:00:00', '', '', 'admin', '01/12/2026 09:00:00');
INSERT INTO FAS_tGLHead VALUES ('GL300', 'Commission Income', 'C', 'I', '', 'Y', 'Y', 'N', 'INR', 'N', 'PL', 'PL', 'A', 'admin', '01/12/2026 09:00:00', '', '', 'admin', '01/12/2026 09:00:00');
INSERT INTO FRW_tResource VALUES ('OMGLH01', 'EN', 'MSG', 'Select the Currency Id, or tick Multi Currency.');
INSERT INTO FRW_tResource VALUES ('OMGLH02', 'EN', 'MSG', 'A head cannot be its own Top Level Head ({0}).');
INSERT INTO FRW_tResource VALUES ('OMGLH03', 'EN', 'MSG', 'Top Level Head {0} does not exist.');
INSERT INTO FRW_tResource VALUES ('OMGLH04', 'EN', 'MSG', 'Category {0} does not exist.');

-- OM: UL_GLHeadCode_View (the GL head code OM, OM_GLHeadCode)
INSERT INTO SAM_tMenu VALUES ('FAS131', 'FAS', 'UL_GLHeadCode_View', 'GL Head Code View', 'FAS > GL Head Code View', '/UL_GLHeadCode_View.aspx', 'S', 'GLHV', 'N', 31);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS131', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS131_PGCaption', 'EN', 'CAPTION', 'Head Code View');

-- OM: UL_GLEnquiryFT_Add
INSERT INTO SAM_tMenu VALUES ('FAS132', 'FAS', 'UL_GLEnquiryFT_Add', 'GL Enquiry', 'FAS > GL Enquiry', '/UL_GLEnquiryFT_Add.aspx', 'S', 'GLE', 'N', 32);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS132', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS132_PGCaption', 'EN', 'CAPTION', 'GL Enquiry');
INSERT INTO FRW_tListItem VALUES ('GLRep', 'As On Date', 'A', 1);
INSERT INTO FRW_tListItem VALUES ('GLRep', 'Period', 'P', 2);
INSERT INTO FRW_tResource VALUES ('OMGLE01', 'EN', 'MSG', 'GL Head {0} comes after GL Head {1}: enter the range in order.');
INSERT INTO FRW_tResource VALUES ('OMGLE02', 'EN', 'MSG', 'Branch {0} does not exist.');
INSERT INTO FRW_tResource VALUES ('OMGLE03', 'EN', 'MSG', 'Enter {0} as a date ({1}).');
INSERT INTO FRW_tResource VALUES ('OMGLE04', 'EN', 'MSG', 'From Date {0} is after To Date {1}.');
-- Postings of November 2026 for the enquiry screens to find (vouchers GLSEED1-4 of the voucher tables; GLSEED4 is a
-- draft and is not counted). GL300 in November: credits 5000.00 + 750.25 = 5750.25.
INSERT INTO INT_tMiscTxnHdr (FASTxnID, VchType, IsRvrsl, BusnDt, RecStatus, CreatedBy, CreatedDt, AuthBy, AuthDt) VALUES ('GLSEED1', 'CRV', 'N', '05/11/2026', 'A', 'admin', '05/11/2026 10:00:00', 'admin', '05/11/2026 17:00:00');
INSERT INTO INT_tMiscTxnHdr (FASTxnID, VchType, IsRvrsl, BusnDt, RecStatus, CreatedBy, CreatedDt, AuthBy, AuthDt) VALUES ('GLSEED2', 'CPV', 'N', '20/11/2026', 'A', 'admin', '20/11/2026 10:00:00', 'admin', '20/11/2026 17:00:00');
INSERT INTO INT_tMiscTxnHdr (FASTxnID, VchType, IsRvrsl, BusnDt, RecStatus, CreatedBy, CreatedDt) VALUES ('GLSEED3', 'CRV', 'N', '25/11/2026', 'U', 'admin', '25/11/2026 10:00:00');
INSERT INTO INT_tMiscTxnHdr (FASTxnID, VchType, IsRvrsl, BusnDt, RecStatus, CreatedBy, CreatedDt) VALUES ('GLSEED4', 'CRV', 'N', '28/11/2026', 'F', 'admin', '28/11/2026 10:00:00');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED1', 1, 'D', 'INR', '05/11/2026', '001', 'FAS', 'GL100', '', 5000, 0, 'Commission received in cash');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED1', 2, 'C', 'INR', '05/11/2026', '001', 'FAS', 'GL300', 'SB1001', 0, 5000, 'Commission on account SB1001');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED2', 1, 'D', 'INR', '20/11/2026', '001', 'FAS', 'GL200', 'SB1001', 1200, 0, 'Creditor paid for account SB1001');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED2', 2, 'C', 'INR', '20/11/2026', '001', 'FAS', 'GL100', '', 0, 1200, 'Cash paid');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED3', 1, 'D', 'INR', '25/11/2026', '001', 'FAS', 'GL100', '', 750.25, 0, 'Commission received in cash');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED3', 2, 'C', 'INR', '25/11/2026', '001', 'FAS', 'GL300', 'SB1001', 0, 750.25, 'Commission on account SB1001');
INSERT INTO INT_tMiscTxnDet (FASTxnID, SlNo, TxnType, TxnCyID, ValueDt, BrID, PrdID, GlHeadID, AcctID, DrAmt, CrAmt, Narration) VALUES ('GLSEED4', 1, 'C', 'INR', '28/11/2026', '001', 'FAS', 'GL300', 'SB1001', 0, 999, 'Draft commission');

-- OM: UL_LedgerEnquiry_Add (it reads the postings seeded for UL_GLEnquiryFT_Add; account SB1001 in November 2026:
-- credits 5000.00 + 750.25, debit 1200.00)
INSERT INTO SAM_tMenu VALUES ('FAS133', 'FAS', 'UL_LedgerEnquiry_Add', 'Ledger Enquiry', 'FAS > Ledger Enquiry', '/UL_LedgerEnquiry_Add.aspx', 'S', 'LEQ', 'N', 33);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS133', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS133_PGCaption', 'EN', 'CAPTION', 'Ledger Enquiry');
INSERT INTO FRW_tListItem VALUES ('OPT', 'GL Head', 'G', 1);
INSERT INTO FRW_tListItem VALUES ('OPT', 'Account', 'A', 2);
INSERT INTO FRW_tResource VALUES ('OMLED01', 'EN', 'MSG', 'Product {0} does not exist.');
