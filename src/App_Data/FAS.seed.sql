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

-- OM: UL_MiscTrans_Add_BPVSO (lists TXNTYP, CY and the messages OM0nn, OMCRVnn: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS120', 'FAS', 'UL_MiscTrans_Add_BPVSO', 'Bank Payment Voucher (Standing Order)', 'FAS > Bank Payment Voucher (Standing Order)', '/UL_MiscTrans_Add_BPVSO.aspx', 'S', 'BPVSO', 'N', 20);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS120', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS120_PGCaption', 'EN', 'CAPTION', 'Bank Payment Voucher (Standing Order)');

-- OM: UL_MiscTrans_BRV_AddSO (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS121', 'FAS', 'UL_MiscTrans_BRV_AddSO', 'Bank Receipt Voucher (Standing Order)', 'FAS > Bank Receipt Voucher (Standing Order)', '/UL_MiscTrans_BRV_AddSO.aspx', 'S', 'BRVSO', 'N', 21);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS121', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS121_PGCaption', 'EN', 'CAPTION', 'Bank Receipt Voucher (Standing Order)');
INSERT INTO FRW_tListItem VALUES ('ISTYP', 'Cheque', 'CHQ', 1);
INSERT INTO FRW_tListItem VALUES ('ISTYP', 'Demand Draft', 'DD', 2);
INSERT INTO FRW_tListItem VALUES ('ISTYP', 'Pay Order', 'PO', 3);

-- OM: UL_MiscTrans_SO_Add (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS122', 'FAS', 'UL_MiscTrans_SO_Add', 'Standing Order Voucher', 'FAS > Standing Order Voucher', '/UL_MiscTrans_SO_Add.aspx', 'S', 'SO', 'N', 22);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS122', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS122_PGCaption', 'EN', 'CAPTION', 'Standing Order Voucher');

-- OM: UL_ServiceTaxTxn (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS123', 'FAS', 'UL_ServiceTaxTxn', 'Service Tax Voucher', 'FAS > Service Tax Voucher', '/UL_ServiceTaxTxn.aspx', 'S', 'ST', 'N', 23);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS123', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS123_PGCaption', 'EN', 'CAPTION', 'Service Tax Voucher');

-- OM: UL_ServiceTaxTxn_AddCPV (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS124', 'FAS', 'UL_ServiceTaxTxn_AddCPV', 'Service Tax Cash Payment Voucher', 'FAS > Service Tax Cash Payment Voucher', '/UL_ServiceTaxTxn_AddCPV.aspx', 'S', 'STCPV', 'N', 24);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS124', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS124_PGCaption', 'EN', 'CAPTION', 'Service Tax Cash Payment Voucher');

-- OM: UL_ServiceTaxTxn_SO (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS125', 'FAS', 'UL_ServiceTaxTxn_SO', 'Service Tax Voucher (Standing Order)', 'FAS > Service Tax Voucher (Standing Order)', '/UL_ServiceTaxTxn_SO.aspx', 'S', 'STSO', 'N', 25);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS125', 'NMDVZCAPRFHGULE');
INSERT INTO FRW_tResource VALUES ('FAS125_PGCaption', 'EN', 'CAPTION', 'Service Tax Voucher (Standing Order)');
-- framework messages
-- P038 is appended to a business-rule message (BREXCEPTIONS) before the yes/no override question, hence the
-- leading space; P039 is the question shown after an add is confirmed on a screen that has a child page.
INSERT INTO FRW_tResource VALUES ('P038', 'EN', 'MSG', ' Do you want to continue?');
INSERT INTO FRW_tResource VALUES ('P039', 'EN', 'MSG', 'Do you want to enter the details on the next screen?');
-- OM: UL_EODLog_Add
INSERT INTO SAM_tMenu VALUES ('FAS150', 'FAS', 'UL_EODLog_Add', 'EOD Log', 'FAS > EOD Log', '/UL_EODLog_Add.aspx', 'S', 'EODL', 'N', 150);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS150', 'NMDVZCAPRFHGULE');
-- A second branch, whose business date the EOD status screen's log query names (ADY, EOD, 31-12-2005).
INSERT INTO SAM_tBranch VALUES ('ADY', 'Adyar', 'Welnono Bank', 'Welnono Finance Ltd', '31/12/2005', 'INR', 'EN');
-- Day end frequencies (list FREQ: the EOD log, Ready for EOD).
INSERT INTO FRW_tListItem VALUES ('FREQ', 'EOD', 'EOD', 1);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'EOM', 'EOM', 2);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'EOY', 'EOY', 3);
INSERT INTO FRW_tResource VALUES ('OMEOD01', 'EN', 'MSG', 'No branch {0}.');
INSERT INTO FRW_tResource VALUES ('OMEOD02', 'EN', 'MSG', 'Branch {0} is not ready for {1} of {2}.');
INSERT INTO FRW_tResource VALUES ('OMEOD03', 'EN', 'MSG', '{1} of {2} has already run for branch {0}.');
INSERT INTO FRW_tResource VALUES ('OMEOD04', 'EN', 'MSG', '{1} of {2} executed for branch {0}.');

-- OM: UL_ReadyForEOD_Add
INSERT INTO SAM_tMenu VALUES ('FAS151', 'FAS', 'UL_ReadyForEOD_Add', 'Ready for EOD', 'FAS > Ready for EOD', '/UL_ReadyForEOD_Add.aspx', 'S', 'RFEOD', 'N', 151);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS151', 'NMDVZCAPRFHGULE');

-- OM: UL_ViewEODStatus_Add
INSERT INTO SAM_tMenu VALUES ('FAS152', 'FAS', 'UL_ViewEODStatus_Add', 'View EOD Status', 'FAS > View EOD Status', '/UL_ViewEODStatus_Add.aspx', 'S', 'VEODS', 'N', 152);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS152', 'NMDVZCAPRFHGULE');

-- Page: TskSchldr1 (the task schedule dialog)
INSERT INTO SAM_tMenu VALUES ('FAS153', 'FAS', 'TskSchldr1', 'Task Scheduler', 'FAS > Task Scheduler', '/TskSchldr1.aspx', 'S', 'TSKS', 'N', 153);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS153', 'NMDVZCAPRFHGULE');
