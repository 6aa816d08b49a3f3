-- The rows a start of the gateway part of 006 needs on the gateway schema (loaded by
-- scripts/db.sh after db/schema_gw.sql): its settings in TBLCI_PARA_GTW (folders relative to the
-- program's folder) and the code tables it joins there, as in db/seed.sql (of the services, the
-- orders and letters that the gateway's files carry).
INSERT INTO TBLCI_PARA_GTW (PARA_NAME, PARA_VALUE) VALUES
('PATH_FILE_INCOMING', 'GTW/INCOMING'),
('PATH_FILE_OUTGOING', 'GTW/OUTGOING'),
('PATH_FILE_OUTGOING_APP', 'GTW/OUTGOING_APP'),
('PATH_LETTER_INCOMING', 'GTW/LETTER_INCOMING'),
('PATH_LETTER_OUTGOING', 'GTW/LETTER_OUTGOING'),
('IMPORT_TYPE', '01'),
('EXPORT_TYPE', '01'),
('IMPORT_STYLE', '01'),
('EXPORT_STYLE', '01'),
('ALLOW_CHECK_ESIGN', '0'),
('ALLOW_CHECK_MAC', '0'),
('ALLOW_PACKAGE', '0'),
('ALLOW_PASS_1_STEP', '0'),
('CONVERT_INCOMING_UNICODE', '0'),
('CONVERT_OUTGOING_UNICODE', '0');

INSERT INTO TBLCI_LIST (CI_ID, CI_CODE, CI_SYSTEM_ID, SERVER_ID, PROVINCE_ID, USED, CI_TYPE, CI_CLASS, CI_NAME, BRANCH_NAME, ADDRESS, PHONE_NUMBER, DIRECT_TYPE) VALUES
(1202001, '01202001', 202, 1, '01', 'U', '1', '1', 'Ngan hang thu nghiem', 'Hoi so', 'Ha Noi', '', '1'),
(1101014, '01101014', 101, 1, '01', 'U', '1', '1', 'So giao dich NHNN', 'So giao dich', 'Ha Noi', '', '1'),
(1301001, '01301001', 301, 1, '01', 'U', '1', '1', 'Ngan hang nhan thu nghiem', 'Hoi so', 'Ha Noi', '', '1');
INSERT INTO TBLFEE (FEE_CODE, FEE_NAME_V, FEE_NAME_E) VALUES ('0', 'Nguoi chuyen tra', 'Sender pays'), ('1', 'Nguoi nhan tra', 'Receiver pays');
INSERT INTO TBLOPERATION1 (OPERT1, NAME) VALUES ('30', 'Chuyen tien co'), ('31', 'Chuyen tien no');
INSERT INTO TBLOPERATION2 (OPERT2, NAME) VALUES ('100', 'Thanh toan hang hoa dich vu');
INSERT INTO TBLSERVICE_LIST (TRX_TYPE, SERV_CODE, NAME_E, NAME_V, TUX_SERV, CAT_ID, TABLE_NAME, PRIORITY) VALUES
('101001', 'LF', 'Low value credit transfer', 'Chuyen tien co gia tri thap', 'LF', '1', 'TBLTRANSACTIONMSG_ORG', '1'),
('201001', 'HF', 'High value credit transfer', 'Chuyen tien co gia tri cao', 'HF', '2', 'TBLTRANSACTIONMSG_ORG', '1'),
('105001', 'PA', 'Low value debit transfer', 'Chuyen tien no gia tri thap', 'PA', '1', 'TBLTRANSACTIONMSG_ORG', '1'),
('205001', 'HP', 'High value debit transfer', 'Chuyen tien no gia tri cao', 'HP', '2', 'TBLTRANSACTIONMSG_ORG', '1'),
('106001', 'LM', 'Low value letter', 'Tra soat gia tri thap', 'LM', '1', 'TBLLETTER_MSG', '2'),
('206001', 'HM', 'High value letter', 'Tra soat gia tri cao', 'HM', '2', 'TBLLETTER_MSG', '2'),
('106002', 'LS', 'Low value letter reply', 'Tra loi tra soat gia tri thap', 'LS', '1', 'TBLLETTER_MSGX', '2'),
('206002', 'HS', 'High value letter reply', 'Tra loi tra soat gia tri cao', 'HS', '2', 'TBLLETTER_MSGX', '2');
INSERT INTO TBLLISTRESPONSECODE (RESPONSE_CODE, DESCRIPTION_V, DESCRIPTION_E, RESEND, AUTO_IQ) VALUES
('0000', 'Thanh cong', 'Success', 'F', 'F'),
('????', 'Chua co tra loi', 'No response yet', 'T', 'T');
INSERT INTO STATUS_LIST (STATUS_TYPE, STATUS_CODE, DESC_VN, DESC_EN) VALUES
('12', '00', 'Kieu moi 2.1', 'New style 2.1'),
('12', '01', 'Kieu moi', 'New style'),
('12', '02', 'Kieu cu', 'Old style'),
('12', '03', 'Khac', 'Other');
-- The names of the gateway's file statuses (type 01: TBLFILES_GTW.FILE_STATUS as clsGWCITAD writes
-- it), of the checks of its orders (type 03: TBLTRANSACTIONMSG_GTW.CHECK_CODE) and of the checks
-- of its letters (type 13: TBLLETTERMSG_GTW / TBLLETTERMSGX_GTW.CHECK_CODE, in the same scheme),
-- which the site's CIGATEWAY monitoring pages show.
INSERT INTO STATUS_LIST (STATUS_TYPE, STATUS_CODE, DESC_VN, DESC_EN) VALUES
('01', '01', 'Loi tep', 'File error'),
('01', '02', 'Da tao tep', 'File created'),
('01', '03', 'Xu ly thanh cong', 'Processed'),
('01', '04', 'Co ban ghi loi', 'Processed with errors'),
('03', '00', 'Cho kiem tra', 'Waiting for check'),
('03', '01', 'Kiem tra loi', 'Check failed'),
('03', '02', 'Da chuyen CITAD', 'Passed to CITAD'),
('03', '03', 'Thanh cong', 'Succeeded'),
('03', '04', 'Khong thanh cong', 'Failed'),
('03', '05', 'Lenh den cho xuat', 'Incoming, waiting for export'),
('03', '06', 'Da xuat', 'Exported'),
('03', '07', 'Loi xuat', 'Export error'),
('13', '00', 'Cho kiem tra', 'Waiting for check'),
('13', '01', 'Kiem tra loi', 'Check failed'),
('13', '02', 'Da chuyen CITAD', 'Passed to CITAD'),
('13', '03', 'Thanh cong', 'Succeeded'),
('13', '04', 'Khong thanh cong', 'Failed'),
('13', '05', 'Thu den cho xuat', 'Incoming, waiting for export'),
('13', '06', 'Da xuat', 'Exported'),
('13', '07', 'Loi xuat', 'Export error');
