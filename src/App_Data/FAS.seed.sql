-- Seed data of the FAS data store (see FAS.schema.sql).
INSERT INTO SAM_tBranch VALUES ('001', 'Head Office', 'Welnono Bank', 'Welnono Finance Ltd', '14/12/2026', 'INR', 'EN');
INSERT INTO SAM_tUser VALUES ('admin', 'Administrator', 'admin123', 'ADMIN', '001', 'EN');
INSERT INTO SAM_tUser VALUES ('clerk', 'Counter Clerk', 'clerk123', 'CLERK', '001', 'EN');
INSERT INTO SAM_tProduct VALUES ('FAS', 'Finance Accounting System');

INSERT INTO SAM_tMenu VALUES ('FAS', '', 'UI_MainMenu', 'Main Menu', 'FAS', '/UI_MainMenu.aspx', 'M', 'MM', 'N', 0);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS', 'V');
INSERT INTO SAM_tRoleMenu VALUES ('CLERK', 'FAS', 'V');

INSERT INTO FRW_tListItem VALUES ('CY', 'Indian Rupee', 'INR', 1);
INSERT INTO FRW_tListItem VALUES ('CY', 'US Dollar', 'USD', 2);

-- start: sign-in and menu
-- The message of the menu-rights check (WELNONO.SAM.ClsSecurity.FuncisMnuValid).
INSERT INTO FRW_tResource VALUES ('SAM_MnuNotAllowed', 'EN', 'MSG', 'You are not allowed to open this screen.');

-- OM: UL_MiscTrans_Add_CRV
INSERT INTO SAM_tMenu VALUES ('FAS101', 'FAS', 'UL_MiscTrans_Add_CRV', 'Cash Receipt Voucher', 'FAS > Cash Receipt Voucher', '/UL_MiscTrans_Add_CRV.aspx', 'S', 'CRV', 'N', 10);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS101', 'NMDVZCAPRFHGUL');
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

-- OM: UL_MiscTrans_BRV_Add
INSERT INTO SAM_tMenu VALUES ('FAS170', 'FAS', 'UL_MiscTrans_BRV_Add', 'Bank Receipt Voucher', 'FAS > Bank Receipt Voucher', '/UL_MiscTrans_BRV_Add.aspx', 'S', 'BRV', 'N', 170);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS170', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS170_PGCaption', 'EN', 'CAPTION', 'Bank Receipt Voucher');
INSERT INTO FRW_tListItem VALUES ('ISTYP', 'Cheque', 'CHQ', 1);
INSERT INTO FRW_tListItem VALUES ('ISTYP', 'Demand Draft', 'DD', 2);
INSERT INTO FRW_tListItem VALUES ('ISTYP', 'Pay Order', 'PO', 3);
INSERT INTO FRW_tResource VALUES ('OMBRV01', 'EN', 'MSG', 'Select the Instrument Type.');

-- OM: UL_MiscTrans_BRV_AddRO
INSERT INTO SAM_tMenu VALUES ('FAS171', 'FAS', 'UL_MiscTrans_BRV_AddRO', 'Bank Receipt Voucher with Office Note', 'FAS > Bank Receipt Voucher with Office Note', '/UL_MiscTrans_BRV_AddRO.aspx', 'S', 'BRVRO', 'N', 171);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS171', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS171_PGCaption', 'EN', 'CAPTION', 'Bank Receipt Voucher with Office Note');

-- OM: UL_MiscTrans_BRV_Add_bulk
INSERT INTO SAM_tMenu VALUES ('FAS172', 'FAS', 'UL_MiscTrans_BRV_Add_bulk', 'Bank Receipt Voucher (Bulk)', 'FAS > Bank Receipt Voucher (Bulk)', '/UL_MiscTrans_BRV_Add_bulk.aspx', 'S', 'BRVB', 'N', 172);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS172', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS172_PGCaption', 'EN', 'CAPTION', 'Bank Receipt Voucher (Bulk)');
INSERT INTO FRW_tListItem VALUES ('EMICHANGE', 'Reduce the EMI', 'EMI', 1);
INSERT INTO FRW_tListItem VALUES ('EMICHANGE', 'Reduce the tenure', 'TENURE', 2);

-- OM: UL_MiscTrans_Add_bulk
INSERT INTO SAM_tMenu VALUES ('FAS173', 'FAS', 'UL_MiscTrans_Add_bulk', 'Miscellaneous Transaction (Bulk)', 'FAS > Miscellaneous Transaction (Bulk)', '/UL_MiscTrans_Add_bulk.aspx', 'S', 'MTB', 'N', 173);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS173', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS173_PGCaption', 'EN', 'CAPTION', 'Miscellaneous Transaction (Bulk)');
INSERT INTO FRW_tListItem VALUES ('PREADV', 'Prepayment', 'P', 1);
INSERT INTO FRW_tListItem VALUES ('PREADV', 'Advance payment', 'A', 2);

-- OM: UL_MiscTrans_Add_CRV_bulk
INSERT INTO SAM_tMenu VALUES ('FAS174', 'FAS', 'UL_MiscTrans_Add_CRV_bulk', 'Cash Receipt Voucher (Bulk)', 'FAS > Cash Receipt Voucher (Bulk)', '/UL_MiscTrans_Add_CRV_bulk.aspx', 'S', 'CRVB', 'N', 174);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS174', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS174_PGCaption', 'EN', 'CAPTION', 'Cash Receipt Voucher (Bulk)');
-- OM: UL_MiscTrans_Add_BPVSO (lists TXNTYP, CY and the messages OM0nn, OMCRVnn: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS120', 'FAS', 'UL_MiscTrans_Add_BPVSO', 'Bank Payment Voucher (Standing Order)', 'FAS > Bank Payment Voucher (Standing Order)', '/UL_MiscTrans_Add_BPVSO.aspx', 'S', 'BPVSO', 'N', 20);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS120', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS120_PGCaption', 'EN', 'CAPTION', 'Bank Payment Voucher (Standing Order)');

-- OM: UL_MiscTrans_BRV_AddSO (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS121', 'FAS', 'UL_MiscTrans_BRV_AddSO', 'Bank Receipt Voucher (Standing Order)', 'FAS > Bank Receipt Voucher (Standing Order)', '/UL_MiscTrans_BRV_AddSO.aspx', 'S', 'BRVSO', 'N', 21);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS121', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS121_PGCaption', 'EN', 'CAPTION', 'Bank Receipt Voucher (Standing Order)');

-- OM: UL_MiscTrans_SO_Add (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS122', 'FAS', 'UL_MiscTrans_SO_Add', 'Standing Order Voucher', 'FAS > Standing Order Voucher', '/UL_MiscTrans_SO_Add.aspx', 'S', 'SO', 'N', 22);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS122', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS122_PGCaption', 'EN', 'CAPTION', 'Standing Order Voucher');

-- OM: UL_ServiceTaxTxn (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS123', 'FAS', 'UL_ServiceTaxTxn', 'Service Tax Voucher', 'FAS > Service Tax Voucher', '/UL_ServiceTaxTxn.aspx', 'S', 'ST', 'N', 23);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS123', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS123_PGCaption', 'EN', 'CAPTION', 'Service Tax Voucher');

-- OM: UL_ServiceTaxTxn_AddCPV (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS124', 'FAS', 'UL_ServiceTaxTxn_AddCPV', 'Service Tax Cash Payment Voucher', 'FAS > Service Tax Cash Payment Voucher', '/UL_ServiceTaxTxn_AddCPV.aspx', 'S', 'STCPV', 'N', 24);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS124', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS124_PGCaption', 'EN', 'CAPTION', 'Service Tax Cash Payment Voucher');

-- OM: UL_ServiceTaxTxn_SO (lists TXNTYP, CY and the messages: see UL_MiscTrans_Add_CRV)
INSERT INTO SAM_tMenu VALUES ('FAS125', 'FAS', 'UL_ServiceTaxTxn_SO', 'Service Tax Voucher (Standing Order)', 'FAS > Service Tax Voucher (Standing Order)', '/UL_ServiceTaxTxn_SO.aspx', 'S', 'STSO', 'N', 25);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS125', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS125_PGCaption', 'EN', 'CAPTION', 'Service Tax Voucher (Standing Order)');
-- framework messages
-- P038 is appended to a business-rule message (BREXCEPTIONS) before the yes/no override question, hence the
-- leading space; P039 is the question shown after an add is confirmed on a screen that has a child page.
INSERT INTO FRW_tResource VALUES ('P038', 'EN', 'MSG', ' Do you want to continue?');
INSERT INTO FRW_tResource VALUES ('P039', 'EN', 'MSG', 'Do you want to enter the details on the next screen?');
-- OM: UL_EODLog_Add
INSERT INTO SAM_tMenu VALUES ('FAS150', 'FAS', 'UL_EODLog_Add', 'EOD Log', 'FAS > EOD Log', '/UL_EODLog_Add.aspx', 'S', 'EODL', 'N', 150);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS150', 'VZLE');
-- A second branch, whose business date the EOD status screen's log query names (ADY, EOD, 31-12-2005).
INSERT INTO SAM_tBranch VALUES ('ADY', 'Adyar', 'Welnono Bank', 'Welnono Finance Ltd', '31/12/2005', 'INR', 'EN');
-- Day end frequencies (list FREQ: the EOD log, Ready for EOD).
INSERT INTO FRW_tListItem VALUES ('FREQ', 'BOD', 'BOD', 1);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'EOD', 'EOD', 2);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'BOM', 'BOM', 3);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'EOM', 'EOM', 4);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'BOY', 'BOY', 5);
INSERT INTO FRW_tListItem VALUES ('FREQ', 'EOY', 'EOY', 6);
INSERT INTO FRW_tResource VALUES ('OMEOD01', 'EN', 'MSG', 'No branch {0}.');
INSERT INTO FRW_tResource VALUES ('OMEOD02', 'EN', 'MSG', 'Branch {0} is not ready for {1} of {2}.');
INSERT INTO FRW_tResource VALUES ('OMEOD03', 'EN', 'MSG', '{1} of {2} has already run for branch {0}.');
INSERT INTO FRW_tResource VALUES ('OMEOD04', 'EN', 'MSG', '{1} of {2} executed for branch {0}.');
INSERT INTO FRW_tResource VALUES ('OMEOD05', 'EN', 'MSG', '{1} of {2} executed for branch {0}: {3} task(s) failed.');

-- OM: UL_ReadyForEOD_Add
INSERT INTO SAM_tMenu VALUES ('FAS151', 'FAS', 'UL_ReadyForEOD_Add', 'Ready for EOD', 'FAS > Ready for EOD', '/UL_ReadyForEOD_Add.aspx', 'S', 'RFEOD', 'N', 151);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS151', 'NMDVZCAPRFHGUL');

-- OM: UL_ViewEODStatus_Add
INSERT INTO SAM_tMenu VALUES ('FAS152', 'FAS', 'UL_ViewEODStatus_Add', 'View EOD Status', 'FAS > View EOD Status', '/UL_ViewEODStatus_Add.aspx', 'S', 'VEODS', 'N', 152);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS152', 'VZL');

-- Page: TskSchldr1 (the task schedule dialog)
INSERT INTO SAM_tMenu VALUES ('FAS153', 'FAS', 'TskSchldr1', 'Task Scheduler', 'FAS > Task Scheduler', '/TskSchldr1.aspx', 'S', 'TSKS', 'N', 153);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS153', '');
-- OM: UL_TaskEntity_Add
INSERT INTO SAM_tMenu VALUES ('FAS140', 'FAS', 'UL_TaskEntity_Add', 'Task Entity', 'FAS > Task Entity', '/UL_TaskEntity_Add.aspx', 'S', 'TSK', 'N', 140);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS140', 'NMDVZCARFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS140_PGCaption', 'EN', 'CAPTION', 'Task Entity Details');
INSERT INTO FRW_tListItem VALUES ('TSKTY', 'Stored Procedure', 'SP', 1);
INSERT INTO FRW_tListItem VALUES ('TSKTY', 'Component', 'CM', 2);
INSERT INTO FRW_tListItem VALUES ('BSDON', 'Branch', 'BR', 1);
INSERT INTO FRW_tListItem VALUES ('BSDON', 'Bank', 'BK', 2);
INSERT INTO FRW_tListItem VALUES ('DATTYP', 'String', 'STRING', 1);
INSERT INTO FRW_tListItem VALUES ('DATTYP', 'Integer', 'INTEGER', 2);
INSERT INTO FRW_tListItem VALUES ('DATTYP', 'Decimal', 'DECIMAL', 3);
INSERT INTO FRW_tListItem VALUES ('DATTYP', 'Date', 'DATE', 4);
INSERT INTO FRW_tListItem VALUES ('DATTYP', 'Boolean', 'BOOLEAN', 5);
-- Messages of the task OM (OMTSKnn). {0} a caption, {1} a parameter's line or the task type.
INSERT INTO FRW_tResource VALUES ('OMTSK01', 'EN', 'MSG', 'Enter the {0} of parameter {1}.');
INSERT INTO FRW_tResource VALUES ('OMTSK02', 'EN', 'MSG', 'Enter the {0}: task type {1} needs it.');

-- OM: UL_TaskEntity_View
INSERT INTO SAM_tMenu VALUES ('FAS141', 'FAS', 'UL_TaskEntity_View', 'Task Entity View', 'FAS > Task Entity View', '/UL_TaskEntity_View.aspx', 'S', 'TSK', 'N', 141);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS141', 'NMDVZCARFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS141_PGCaption', 'EN', 'CAPTION', 'Task Entity View');

-- OM: UL_TaskBrLink_Add
INSERT INTO SAM_tMenu VALUES ('FAS142', 'FAS', 'UL_TaskBrLink_Add', 'Task Branch Link', 'FAS > Task Branch Link', '/UL_TaskBrLink_Add.aspx', 'S', 'TBL', 'N', 142);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS142', 'NMDVZCARFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS142_PGCaption', 'EN', 'CAPTION', 'Task Branch Link');
-- Messages of the task branch link OM (OMTBLnn). {0} a branch, task or caption, {1} a task's line.
INSERT INTO FRW_tResource VALUES ('OMTBL01', 'EN', 'MSG', 'Branch {0} does not exist.');
INSERT INTO FRW_tResource VALUES ('OMTBL02', 'EN', 'MSG', 'Enter the {0} of task line {1}.');
INSERT INTO FRW_tResource VALUES ('OMTBL03', 'EN', 'MSG', 'Add at least one task to the branch.');
INSERT INTO FRW_tResource VALUES ('OMTBL04', 'EN', 'MSG', 'Task {0} of line {1} is not a task entity.');
INSERT INTO FRW_tResource VALUES ('OMTBL05', 'EN', 'MSG', 'Task {0} of line {1} is already linked above.');
INSERT INTO FRW_tResource VALUES ('OMTBL06', 'EN', 'MSG', 'The {0} of task line {1} is not a date (dd/mm/yyyy).');
INSERT INTO FRW_tResource VALUES ('OMTBL07', 'EN', 'MSG', 'The End Date of task line {1} is before its Start Date.');

-- OM: UL_TaskBrLink_View
INSERT INTO SAM_tMenu VALUES ('FAS143', 'FAS', 'UL_TaskBrLink_View', 'Task Branch Link View', 'FAS > Task Branch Link View', '/UL_TaskBrLink_View.aspx', 'S', 'TBL', 'N', 143);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS143', 'NMDVZCARFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS143_PGCaption', 'EN', 'CAPTION', 'Task Branch Link View');

-- OM: UL_BrTaskPrmLink_Add
INSERT INTO SAM_tMenu VALUES ('FAS144', 'FAS', 'UL_BrTaskPrmLink_Add', 'Branch Task Parameter Link', 'FAS > Branch Task Parameter Link', '/UL_BrTaskPrmLink_Add.aspx', 'S', 'BTP', 'N', 144);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS144', 'NMDVZCARFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS144_PGCaption', 'EN', 'CAPTION', 'Branch Task Parameter Link');
-- Messages of the branch task parameter OM (OMBTPnn).
INSERT INTO FRW_tResource VALUES ('OMBTP01', 'EN', 'MSG', 'Task {0} is not linked to branch {1} at {2}.');
INSERT INTO FRW_tResource VALUES ('OMBTP02', 'EN', 'MSG', 'Enter the {0} of value line {1}.');
INSERT INTO FRW_tResource VALUES ('OMBTP03', 'EN', 'MSG', 'Parameter {0} is not a parameter of task {1}.');
INSERT INTO FRW_tResource VALUES ('OMBTP04', 'EN', 'MSG', 'Parameter {0} of line {1} is given above.');
INSERT INTO FRW_tResource VALUES ('OMBTP05', 'EN', 'MSG', 'Enter the value of parameter {0}.');

-- OM: UL_BrTaskPrmLink_View
INSERT INTO SAM_tMenu VALUES ('FAS145', 'FAS', 'UL_BrTaskPrmLink_View', 'Branch Task Parameter Link View', 'FAS > Branch Task Parameter Link View', '/UL_BrTaskPrmLink_View.aspx', 'S', 'BTP', 'N', 145);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS145', 'NMDVZCARFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS145_PGCaption', 'EN', 'CAPTION', 'Branch Task Parameter Link View');
-- OM: UL_MiscTrans_Add_CPV
INSERT INTO SAM_tMenu VALUES ('FAS110', 'FAS', 'UL_MiscTrans_Add_CPV', 'Cash Payment Voucher', 'FAS > Cash Payment Voucher', '/UL_MiscTrans_Add_CPV.aspx', 'S', 'CPV', 'N', 11);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS110', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS110_PGCaption', 'EN', 'CAPTION', 'Cash Payment Voucher');

-- OM: UL_MiscTrans_Add_CPVSO
INSERT INTO SAM_tMenu VALUES ('FAS111', 'FAS', 'UL_MiscTrans_Add_CPVSO', 'Cash Payment Voucher (SO)', 'FAS > Cash Payment Voucher (SO)', '/UL_MiscTrans_Add_CPVSO.aspx', 'S', 'CPVSO', 'N', 12);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS111', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS111_PGCaption', 'EN', 'CAPTION', 'Cash Payment Voucher (SO)');

-- OM: UL_MiscTrans_Add_CPVST (its OM is the cash payment voucher's, OM_MiscTrans_CPV)
INSERT INTO SAM_tMenu VALUES ('FAS112', 'FAS', 'UL_MiscTrans_Add_CPVST', 'Cash Payment Voucher (ST)', 'FAS > Cash Payment Voucher (ST)', '/UL_MiscTrans_Add_CPVST.aspx', 'S', 'CPVST', 'N', 13);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS112', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS112_PGCaption', 'EN', 'CAPTION', 'Cash Payment Voucher (ST)');

-- OM: UL_MiscTrans_Add_CRVSO
INSERT INTO SAM_tMenu VALUES ('FAS113', 'FAS', 'UL_MiscTrans_Add_CRVSO', 'Cash Receipt Voucher (SO)', 'FAS > Cash Receipt Voucher (SO)', '/UL_MiscTrans_Add_CRVSO.aspx', 'S', 'CRVSO', 'N', 14);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS113', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS113_PGCaption', 'EN', 'CAPTION', 'Cash Receipt Voucher (SO)');

-- OM: UL_MiscTrans_Add_TDSCredit
INSERT INTO SAM_tMenu VALUES ('FAS114', 'FAS', 'UL_MiscTrans_Add_TDSCredit', 'TDS Credit Voucher', 'FAS > TDS Credit Voucher', '/UL_MiscTrans_Add_TDSCredit.aspx', 'S', 'TDS', 'N', 15);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS114', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS114_PGCaption', 'EN', 'CAPTION', 'TDS Credit Voucher');
-- OM: UL_MiscTrans_Add
INSERT INTO SAM_tMenu VALUES ('FAS160', 'FAS', 'UL_MiscTrans_Add', 'Miscellaneous Business Operation', 'FAS > Miscellaneous Business Operation', '/UL_MiscTrans_Add.aspx', 'S', 'MTV', 'N', 160);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS160', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS160_PGCaption', 'EN', 'CAPTION', 'Miscellaneous Business Operation');

-- OM: UL_MiscTrans_Add_BPV
INSERT INTO SAM_tMenu VALUES ('FAS161', 'FAS', 'UL_MiscTrans_Add_BPV', 'Bank Payment Voucher', 'FAS > Bank Payment Voucher', '/UL_MiscTrans_Add_BPV.aspx', 'S', 'BPV', 'N', 161);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS161', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS161_PGCaption', 'EN', 'CAPTION', 'Bank Payment Voucher');

-- OM: UL_MiscTrans_Add_BPVRO
INSERT INTO SAM_tMenu VALUES ('FAS162', 'FAS', 'UL_MiscTrans_Add_BPVRO', 'Bank Payment Voucher RO', 'FAS > Bank Payment Voucher RO', '/UL_MiscTrans_Add_BPVRO.aspx', 'S', 'BPVRO', 'N', 162);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS162', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS162_PGCaption', 'EN', 'CAPTION', 'Bank Payment Voucher RO');

-- OM: UL_MiscTrans_View (the vouchers of every voucher screen, opened by number)
INSERT INTO SAM_tMenu VALUES ('FAS163', 'FAS', 'UL_MiscTrans_View', 'Voucher View', 'FAS > Voucher View', '/UL_MiscTrans_View.aspx', 'S', 'MTVW', 'N', 163);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS163', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS163_PGCaption', 'EN', 'CAPTION', 'Voucher View');
-- OM: UL_GLHeadCode_Add
INSERT INTO SAM_tMenu VALUES ('FAS130', 'FAS', 'UL_GLHeadCode_Add', 'GL Head Code', 'FAS > GL Head Code', '/UL_GLHeadCode_Add.aspx', 'S', 'GLH', 'N', 30);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS130', 'NMDVZCAPRFHGUL');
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
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS131', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS131_PGCaption', 'EN', 'CAPTION', 'Head Code View');

-- OM: UL_GLEnquiryFT_Add
INSERT INTO SAM_tMenu VALUES ('FAS132', 'FAS', 'UL_GLEnquiryFT_Add', 'GL Enquiry', 'FAS > GL Enquiry', '/UL_GLEnquiryFT_Add.aspx', 'S', 'GLE', 'N', 32);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS132', 'VZL');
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
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS133', 'VZL');
INSERT INTO FRW_tResource VALUES ('FAS133_PGCaption', 'EN', 'CAPTION', 'Ledger Enquiry');
INSERT INTO FRW_tListItem VALUES ('OPT', 'GL Head', 'G', 1);
INSERT INTO FRW_tListItem VALUES ('OPT', 'Account', 'A', 2);
INSERT INTO FRW_tResource VALUES ('OMLED01', 'EN', 'MSG', 'Product {0} does not exist.');

-- OM: UL_BOEntry_Add
INSERT INTO SAM_tMenu VALUES ('FAS180', 'FAS', 'UL_BOEntry_Add', 'Business Operation Entry', 'FAS > Business Operation Entry', '/UL_BOEntry_Add.aspx', 'S', 'BOE', 'N', 180);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS180', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS180_PGCaption', 'EN', 'CAPTION', 'Business Operation Entry');
INSERT INTO FRW_tResource VALUES ('OMBOE01', 'EN', 'MSG', 'Select the {0}.');
INSERT INTO FRW_tResource VALUES ('OMBOE02', 'EN', 'MSG', 'Enter the {0} or the Account ID.');
INSERT INTO FRW_tResource VALUES ('OMBOE03', 'EN', 'MSG', 'The {0} must be greater than zero.');
INSERT INTO FRW_tResource VALUES ('OMBOE04', 'EN', 'MSG', 'The exchange amount and the service tax may not be below zero.');
INSERT INTO FRW_tResource VALUES ('FAS180_HeadType', 'EN', 'CAPTION', 'Head Type');
INSERT INTO FRW_tResource VALUES ('FAS180_BusnDt', 'EN', 'CAPTION', 'Business Date');
INSERT INTO FRW_tResource VALUES ('FAS180_ChequeNo', 'EN', 'CAPTION', 'Cheque No');
INSERT INTO FRW_tResource VALUES ('FAS180_ChequeDt', 'EN', 'CAPTION', 'Cheque Date');

-- OM: UL_IBTMiscTran_Add
INSERT INTO SAM_tMenu VALUES ('FAS181', 'FAS', 'UL_IBTMiscTran_Add', 'IBT Miscellaneous Business Operation', 'FAS > IBT Miscellaneous Business Operation', '/UL_IBTMiscTran_Add.aspx', 'S', 'IBT', 'N', 181);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS181', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS181_PGCaption', 'EN', 'CAPTION', 'IBT Miscellaneous Business Operation');

-- OM: UL_IBTMiscTran_View
INSERT INTO SAM_tMenu VALUES ('FAS182', 'FAS', 'UL_IBTMiscTran_View', 'IBT Miscellaneous Business Operation View', 'FAS > IBT Miscellaneous Business Operation View', '/UL_IBTMiscTran_View.aspx', 'S', 'IBTV', 'V', 182);
INSERT INTO SAM_tRoleMenu VALUES ('ADMIN', 'FAS182', 'NMDVZCAPRFHGUL');
INSERT INTO FRW_tResource VALUES ('FAS182_PGCaption', 'EN', 'CAPTION', 'IBT Miscellaneous Business Operation View');
