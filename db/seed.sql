-- The rows a start of the programs needs on the CITAD schema (loaded by scripts/db.sh after
-- db/schema.sql): the TBLENV_CONTROL settings the programs read, the code tables, the bank and the
-- central bank, one user with a known password, one group with rights on the menu, one registered
-- PC. Dates are yyyyMMdd text and times yyyyMMddHHmmss text, as the programs write them.
--   user:     admin / citad123   (TBLUSER.PASSWORDS = MD5 of the password as upper-case hex)
--   bank:     CI_ID 1202001, CI_CODE 01202001;  central bank CI_ID 1101014, CI_CODE 01101014;
--             a receiving bank CI_ID 1301001, CI_CODE 01301001 (direct members; characters 3-5 of a
--             CI_CODE are its CI system, as the gateway and the transfer page read them)
--   services: TRX_TYPE as the gateway (006) numbers them: first digit 1 low value / 2 high value
--             (CAT_ID 1 / 2), the next two the kind (01 credit, 02 balance warning, 04 inquiry,
--             05 debit, 06 letter, 09 fund return), the last three 001 the order itself, other
--             numbers the messages about it
--   PC:       HDD_ID 1, COMPUTER_NAME localhost, HDD_SERIAL CITAD-DEV

INSERT INTO TBLENV_CONTROL (TYPE, VALUE, UNIT, DESCRIPTION, DISPLAY) VALUES
('BANK_ID', '1202001', '', 'Ma so ngan hang', '1'),
('BANK_CODE', '01202001', '', 'Ma ngan hang', '1'),
('SYSTEM_CODE', 'IBPS', '', 'Ma he thong', '1'),
('TAD_ID', '01', '', 'Ma TAD', '1'),
('O_RPC_ID', '01', '', 'Ma RPC', '1'),
('GLOBAL_DATE', '20240102', '', 'Ngay lam viec', '1'),
('CI_VERSION', '1.0.0', '', '20240102', '1'),
('NEW_VERSION', '1.0.0', '', '20240102', '0'),
('VERSION_UPDATE_INFO', '', '', 'Thong tin cap nhat', '0'),
('GRID_SIZE', '20', '', 'So dong tren luoi', '1'),
('USE_ESIGN', '0', '', 'Dung chu ky dien tu', '1'),
('ESGNCHK', '0', '', 'Kiem tra chu ky dien tu', '1'),
('IKEY_PROVIDER', '', '', 'Nha cung cap IKEY', '1'),
('IKEY_SERIAL', '', '', 'So IKEY', '0'),
('USE_PALMVEIN', '0', '', 'Dung van tay', '1'),
('USE_GATEWAY', '1', '', 'Dung cong ket noi', '1'),
('APPR_AUTO', '0', '', 'Duyet tu dong', '1'),
('APPR_NUM', '50', '', 'So lenh duyet', '1'),
('AUTO_APP_TIMEOUT', '60', 's', 'Chu ky duyet tu dong', '1'),
('APPROVE_MULTI_TRX', '0', '', 'Duyet nhieu lenh', '1'),
('CONFIRM_MULTI_TRX', '0', '', 'Kiem tra nhieu lenh', '1'),
('REINPUTITEMS', '0000000000', '', 'Yeu to nhap lai', '1'),
('MOREIMPORT', '0', '', 'Nhap nhieu lenh', '1'),
('RELATION_NO_FORMAT', 'N', '', 'Dang so but toan', '1'),
('ORG_READONLY', 'F', '', 'Khoa sua lenh goc', '1'),
('IMP_LETTER', '0', '', 'Nhap tra soat', '1'),
('WRITE_LOG', '0', '', 'Ghi log', '1'),
('PERIOD_LOGOFF', '30', 'm', 'Thoi gian tu thoat', '1'),
('PERIOD_TIME_CHANGE', '90', 'd', 'Chu ky doi mat khau', '1'),
('BROWSER_TIMEOUT', '300', 's', 'Thoi gian cho trinh duyet', '1'),
('IN_1TRANG_DI', '0', '', 'In 1 trang lenh di', '1'),
('IN_1TRANG_DEN', '0', '', 'In 1 trang lenh den', '1'),
('IN_SOLIENBANCHINH_DI', '1', '', 'So lien ban chinh di', '1'),
('IN_SOLIENBANCHINH_DEN', '1', '', 'So lien ban chinh den', '1'),
('IN_SOLIENBANSAO_DI', '1', '', 'So lien ban sao di', '1'),
('IN_SOLIENBANSAO_DEN', '1', '', 'So lien ban sao den', '1'),
('LANGUAGE', 'VN', '', 'Ngon ngu', '1'),
('VERSION_DIR', 'VERSION', '', 'Thu muc phien ban', '0'),
('UPDATER_DIR', 'UPDATER', '', 'Thu muc cap nhat', '0'),
('CITAD_DIR', 'CITAD', '', 'Thu muc chuong trinh', '0'),
('BACKUP_DIR', 'BACKUP', '', 'Thu muc sao luu', '0'),
('COMMUNICATION_DIR', 'COMMUNICATION', '', 'Thu muc truyen thong', '0'),
('CONNECT_TYPE', '1', '', 'Kieu ket noi', '0'),
('IP_ADDRESS', '127.0.0.1', '', 'Dia chi may chu', '0'),
('PORT_NUMBER', '9000', '', 'Cong may chu', '0'),
('IP2_ADDRESS', '127.0.0.1', '', 'Dia chi may chu du phong', '0'),
('PORT2_NUMBER', '9000', '', 'Cong may chu du phong', '0'),
('TIME_AUTO', '60', 's', 'Chu ky tu dong', '0'),
('MESSAGES_NUM', '10', '', 'So dien mot lan', '0'),
('BLOCK_SIZE', '4096', '', 'Kich thuoc khoi', '0');

INSERT INTO TBLDATE_STEP (TRX_DATE, STEP) VALUES ('20240102', '1');

INSERT INTO TBLPROVINCE_LIST (PROVINCE_ID, PROVINCE_NAME, CONNECT_TYPE) VALUES ('01', 'Ha Noi', '1');
INSERT INTO TBLCI_SYSTEM (CI_SYSTEM_ID, CI_SYSTEM_NAME, CI_NAME) VALUES
(202, 'NHTN', 'Ngan hang thu nghiem'), (101, 'NHNN', 'Ngan hang Nha nuoc'), (301, 'NHTN2', 'Ngan hang nhan thu nghiem');
INSERT INTO TBLSERVER_LIST (SERVER_ID, PROVINCE_ID, SERVER_NAME, SERVER_CLASS) VALUES (1, '01', 'RPC Ha Noi', '1');
INSERT INTO TBLCI_LIST (CI_ID, CI_CODE, CI_SYSTEM_ID, SERVER_ID, PROVINCE_ID, USED, CI_TYPE, CI_CLASS, CI_NAME, BRANCH_NAME, ADDRESS, PHONE_NUMBER, DIRECT_TYPE) VALUES
(1202001, '01202001', 202, 1, '01', 'U', '1', '1', 'Ngan hang thu nghiem', 'Hoi so', 'Ha Noi', '', '1'),
(1101014, '01101014', 101, 1, '01', 'U', '1', '1', 'So giao dich NHNN', 'So giao dich', 'Ha Noi', '', '1'),
(1301001, '01301001', 301, 1, '01', 'U', '1', '1', 'Ngan hang nhan thu nghiem', 'Hoi so', 'Ha Noi', '', '1');

INSERT INTO TBLCURRENCY (ID, CURRENCY, NAME_V, NAME_E, COUNTRYNAME_V, COUNTRYNAME_E) VALUES
('VND', 'VND', 'Dong Viet Nam', 'Vietnam Dong', 'Viet Nam', 'Vietnam'),
('USD', 'USD', 'Do la My', 'US Dollar', 'My', 'United States');
INSERT INTO TBLTRX_TYPE (ID, NAME_V, NAME_E, COMMENTS) VALUES
('901', 'Ngay phien ban', 'Version date', '20240101');
INSERT INTO TBLCATEGORISE_LIST (ID, NAME_V, NAME_E) VALUES (1, 'Gia tri thap', 'Low value'), (2, 'Gia tri cao', 'High value');
INSERT INTO TBLSTATUS_LIST (ID, NAME_V, NAME_E) VALUES (0, 'Cho xu ly', 'Waiting'), (1, 'Moi lap', 'New');
-- The PROCESS values the pages and the gateway write, named as the pages' status filters name
-- them: 10-12 are the states of an incoming order's reply, 13 an approval left to an approver,
-- 14 an order without response that was blocked (reported).
INSERT INTO TBLSTATUS_LIST (ID, NAME_V, NAME_E) VALUES
(2, 'Cho kiem tra', 'Waiting for check'), (3, 'Cho duyet', 'Waiting for approval'), (4, 'Da kiem tra', 'Checked'),
(5, 'Da duyet', 'Approved'), (6, 'Bi tra lai', 'Returned'), (7, 'Da xu ly', 'Processed'), (8, 'Cho duyet', 'Waiting for approval'),
(9, 'Da gui', 'Sent'), (10, 'Tra loi cho duyet', 'Reply waiting for approval'), (11, 'Tra loi da duyet', 'Reply approved'),
(12, 'Tra loi bi tra lai', 'Reply returned'), (13, 'Cho duyet', 'Waiting for approval'), (14, 'Da phong toa', 'Blocked');
INSERT INTO TBLFEE (FEE_CODE, FEE_NAME_V, FEE_NAME_E) VALUES ('0', 'Nguoi chuyen tra', 'Sender pays'), ('1', 'Nguoi nhan tra', 'Receiver pays');
INSERT INTO TBLOPERATION1 (OPERT1, NAME) VALUES ('30', 'Chuyen tien co'), ('31', 'Chuyen tien no');
INSERT INTO TBLOPERATION2 (OPERT2, NAME) VALUES ('100', 'Thanh toan hang hoa dich vu');
INSERT INTO TBLLISTRESPONSECODE (RESPONSE_CODE, DESCRIPTION_V, DESCRIPTION_E, RESEND, AUTO_IQ) VALUES
('0000', 'Thanh cong', 'Success', 'F', 'F'),
('????', 'Chua co tra loi', 'No response yet', 'T', 'T');
-- The answers the gateway writes and the reports count: "_000" answered (the look-ups' "Thanh cong"),
-- 8103 an order that a cancel request cancelled, 5516 a debit order the receiving bank refused,
-- ZZZZ, 1230 and 2230 no answer yet (the day's no-response count).
INSERT INTO TBLLISTRESPONSECODE (RESPONSE_CODE, DESCRIPTION_V, DESCRIPTION_E, RESEND, AUTO_IQ) VALUES
('1000', 'Thanh cong', 'Successful', 'F', 'F'), ('2000', 'Thanh cong', 'Successful', 'F', 'F'),
('3000', 'Thanh cong', 'Successful', 'F', 'F'), ('4000', 'Thanh cong', 'Successful', 'F', 'F'),
('5000', 'Thanh cong', 'Successful', 'F', 'F'), ('6000', 'Thanh cong', 'Successful', 'F', 'F'),
('8103', 'Lenh da bi huy', 'Order cancelled', 'F', 'F'), ('5516', 'Lenh no bi tu choi', 'Debit order refused', 'F', 'F'),
('ZZZZ', 'Chua co tra loi', 'No response yet', 'F', 'T'), ('1230', 'Chua co tra loi', 'No response yet', 'F', 'T'),
('2230', 'Chua co tra loi', 'No response yet', 'F', 'T');
INSERT INTO TBLSERVICE_LIST (TRX_TYPE, SERV_CODE, NAME_E, NAME_V, TUX_SERV, CAT_ID, TABLE_NAME, PRIORITY) VALUES
('101001', 'LF', 'Low value credit transfer', 'Chuyen tien co gia tri thap', 'LF', '1', 'TBLTRANSACTIONMSG_ORG', '1'),
('201001', 'HF', 'High value credit transfer', 'Chuyen tien co gia tri cao', 'HF', '2', 'TBLTRANSACTIONMSG_ORG', '1'),
('105001', 'PA', 'Low value debit transfer', 'Chuyen tien no gia tri thap', 'PA', '1', 'TBLTRANSACTIONMSG_ORG', '1'),
('205001', 'HP', 'High value debit transfer', 'Chuyen tien no gia tri cao', 'HP', '2', 'TBLTRANSACTIONMSG_ORG', '1'),
('101006', 'LC', 'Low value cancel request', 'Yeu cau huy gia tri thap', 'LC', '1', 'TBLCANCEL_TRX', '1'),
('201006', 'HC', 'High value cancel request', 'Yeu cau huy gia tri cao', 'HC', '2', 'TBLCANCEL_TRX', '1'),
('105003', 'LA', 'Low value debit accepted', 'Chap nhan lenh no gia tri thap', 'LA', '1', 'TBLPRE_AUTH_DEBITX', '1'),
('105004', 'LU', 'Low value debit refused', 'Tu choi lenh no gia tri thap', 'LU', '1', 'TBLPRE_AUTH_DEBITX', '1'),
('205003', 'HA', 'High value debit accepted', 'Chap nhan lenh no gia tri cao', 'HA', '2', 'TBLPRE_AUTH_DEBITX', '1'),
('205004', 'HU', 'High value debit refused', 'Tu choi lenh no gia tri cao', 'HU', '2', 'TBLPRE_AUTH_DEBITX', '1'),
('106001', 'LM', 'Low value letter', 'Tra soat gia tri thap', 'LM', '1', 'TBLLETTER_MSG', '2'),
('206001', 'HM', 'High value letter', 'Tra soat gia tri cao', 'HM', '2', 'TBLLETTER_MSG', '2'),
('106002', 'LS', 'Low value letter reply', 'Tra loi tra soat gia tri thap', 'LS', '1', 'TBLLETTER_MSGX', '2'),
('206002', 'HS', 'High value letter reply', 'Tra loi tra soat gia tri cao', 'HS', '2', 'TBLLETTER_MSGX', '2'),
('109001', 'LR', 'Low value fund return request', 'Yeu cau hoan chuyen gia tri thap', 'LR', '1', 'TBLFUND_RETURN', '2'),
('209001', 'HR', 'High value fund return request', 'Yeu cau hoan chuyen gia tri cao', 'HR', '2', 'TBLFUND_RETURN', '2'),
('109002', 'LE', 'Low value fund return accepted', 'Chap nhan hoan chuyen gia tri thap', 'LE', '1', 'TBLFUND_RETURNX', '2'),
('209002', 'HE', 'High value fund return accepted', 'Chap nhan hoan chuyen gia tri cao', 'HE', '2', 'TBLFUND_RETURNX', '2'),
('109003', 'LT', 'Low value fund return refused', 'Tu choi hoan chuyen gia tri thap', 'LT', '1', 'TBLFUND_RETURNX', '2'),
('209003', 'HT', 'High value fund return refused', 'Tu choi hoan chuyen gia tri cao', 'HT', '2', 'TBLFUND_RETURNX', '2'),
('202001', 'WR', 'Balance warning registration', 'Dang ky canh bao so du', 'WR', '2', 'TBLREG_WARNING_BALANCE', '2'),
('104002', 'OI', 'Overall limit inquiry', 'Van tin han muc tong the', 'OI', '1', 'TBLINQ_OVERALL_LIMIT', '2'),
('204001', 'BI', 'Settlement balance inquiry', 'Van tin so du tai khoan quyet toan', 'BI', '2', 'TBLINQ_BALANCE', '2'),
('909090', 'RC', 'Data recovery request from RPC', 'Yeu cau khoi phuc du lieu tu RPC', 'RC', '2', 'TBLRECOVERY', '2');
-- The inquiry about a sent order that the no-response page creates (LI, HI; the gateway's 101002, 201002).
INSERT INTO TBLSERVICE_LIST (TRX_TYPE, SERV_CODE, NAME_E, NAME_V, TUX_SERV, CAT_ID, TABLE_NAME, PRIORITY) VALUES
('101002', 'LI', 'Low value transfer inquiry', 'Van tin lenh gia tri thap', 'LI', '1', 'TBLINQ_TRX', '1'),
('201002', 'HI', 'High value transfer inquiry', 'Van tin lenh gia tri cao', 'HI', '2', 'TBLINQ_TRX', '1');
-- The services that reach the bank only in the central server's files, as 006 reads them
-- (objCom.TransactionBySerial numbers the warnings 202002 and 104003; objCom.CompareTotalsAndCatalogueFiles
-- loads catalogue files by the service of their TBLFILE_INFO row), and the citizen-budget message
-- 501001 that the gateway queues itself
-- (mdlCommon.fcnGetTable_Name3 looks it up as HL; its queue row is its only record).
INSERT INTO TBLSERVICE_LIST (TRX_TYPE, SERV_CODE, NAME_E, NAME_V, TUX_SERV, CAT_ID, TABLE_NAME, PRIORITY) VALUES
('202002', 'WN', 'Settlement balance warning', 'Canh bao so du tai khoan quyet toan', 'WN', '2', 'TBLWARNING_BALANCE', '2'),
('104003', 'OW', 'Overall limit warning', 'Canh bao han muc tong the', 'OW', '1', 'TBLWARNING_OVERALL_LIMIT', '2'),
('501001', 'HL', 'Citizen budget routing', 'Dinh tuyen ngan sach', 'HL', '2', 'TBLMESSAGE_QUEUE', '2'),
('809001', 'SY', 'Catalogue', 'Danh muc', NULL, '3', 'TBLPROVINCE_LIST', NULL),
('809002', 'MA', 'Bank list', 'Danh sach ngan hang', NULL, '3', 'TBLCI_LIST', NULL);
INSERT INTO TBLFILE_INFO (FILE_NAME, TRX_TYPE, FILE_TYPE, TABLE_NAME, SR, DESCRIPTION_V, DESCRIPTION_E, COMMENTS) VALUES
('RHV120', '201001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri cao RHV120', 'High value data file RHV120', ''),
('RLV120', '101001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri thap RLV120', 'Low value data file RLV120', ''),
('RHV520', '201001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri cao RHV520', 'High value data file RHV520', ''),
('RLV520', '101001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri thap RLV520', 'Low value data file RLV520', ''),
('RHV620', '201001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri cao RHV620', 'High value data file RHV620', ''),
('RLV620', '101001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri thap RLV620', 'Low value data file RLV620', ''),
('RHV920', '201001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri cao RHV920', 'High value data file RHV920', ''),
('RLV920', '101001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri thap RLV920', 'Low value data file RLV920', ''),
('RHV126', '201001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri cao RHV126', 'High value data file RHV126', ''),
('RLV126', '101001', '07', 'TBLTRANSACTIONMSG_ORG', 'R', 'Tep du lieu gia tri thap RLV126', 'Low value data file RLV126', '');
-- The kinds of the files the central server sends, as 006 objCom.fcnUpdateDataMsg handles them by
-- FILE_TYPE (the row of the name's first six characters; each TRX_TYPE a file carries names the
-- table of its lines): 07 the day's data files above, which RPC also sends again on a recovery
-- request (orders and the letters, returns and replies about them, new rows keyed by their
-- service); 01 the result files RHV101/RLV101 (the results of the bank's own messages); 05 the
-- compare files (each line one transaction after a one-character mark), 04 and 06 their totals
-- (RHL_CS, RHL_HS, fixed layout; the table follows the line's TRX_TYPE); 03 the warning files;
-- 08 the catalogues (bank list, provinces).
INSERT INTO TBLFILE_INFO (FILE_NAME, TRX_TYPE, FILE_TYPE, TABLE_NAME, SR, DESCRIPTION_V, DESCRIPTION_E, COMMENTS)
SELECT F.FILE_NAME, S.TRX_TYPE, F.FILE_TYPE, S.TABLE_NAME, 'R', F.DESCRIPTION_V, F.DESCRIPTION_E, ''
FROM TBLFILE_INFO F, TBLSERVICE_LIST S
WHERE F.TRX_TYPE IN ('101001', '201001') AND SUBSTR(S.TRX_TYPE, 1, 1) = SUBSTR(F.TRX_TYPE, 1, 1) AND S.TRX_TYPE <> F.TRX_TYPE
  AND S.TABLE_NAME IN ('TBLTRANSACTIONMSG_ORG', 'TBLPRE_AUTH_DEBITX', 'TBLLETTER_MSG', 'TBLLETTER_MSGX', 'TBLFUND_RETURN', 'TBLFUND_RETURNX');
INSERT INTO TBLFILE_INFO (FILE_NAME, TRX_TYPE, FILE_TYPE, TABLE_NAME, SR, DESCRIPTION_V, DESCRIPTION_E, COMMENTS)
SELECT F.FILE_NAME, S.TRX_TYPE, '01', S.TABLE_NAME, 'R', F.DESCRIPTION_V, F.DESCRIPTION_E, ''
FROM (SELECT 'RHV101' FILE_NAME, '2' CAT_ID, 'Tep ket qua gia tri cao' DESCRIPTION_V, 'High value result file' DESCRIPTION_E FROM DUAL
      UNION ALL SELECT 'RLV101', '1', 'Tep ket qua gia tri thap', 'Low value result file' FROM DUAL) F, TBLSERVICE_LIST S
WHERE S.CAT_ID = F.CAT_ID AND S.TABLE_NAME IN ('TBLTRANSACTIONMSG_ORG', 'TBLCANCEL_TRX', 'TBLPRE_AUTH_DEBITX', 'TBLLETTER_MSG', 'TBLLETTER_MSGX', 'TBLFUND_RETURN', 'TBLFUND_RETURNX');
INSERT INTO TBLFILE_INFO (FILE_NAME, TRX_TYPE, FILE_TYPE, TABLE_NAME, SR, DESCRIPTION_V, DESCRIPTION_E, COMMENTS) VALUES
('RHV_CR', '201001', '05', 'TBLHV_COMPARE', 'R', 'Tep doi chieu gia tri cao', 'High value compare file', ''),
('RHV_CR', '205001', '05', 'TBLHV_COMPARE', 'R', 'Tep doi chieu gia tri cao', 'High value compare file', ''),
('RLV_CR', '101001', '05', 'TBLLV_COMPARE', 'R', 'Tep doi chieu gia tri thap', 'Low value compare file', ''),
('RLV_CR', '105001', '05', 'TBLLV_COMPARE', 'R', 'Tep doi chieu gia tri thap', 'Low value compare file', ''),
('RHV_HR', '201001', '05', 'TBLHHV_COMPARE', 'R', 'Tep doi chieu gia tri cao hoi so', 'Head office high value compare file', ''),
('RHV_HR', '205001', '05', 'TBLHHV_COMPARE', 'R', 'Tep doi chieu gia tri cao hoi so', 'Head office high value compare file', ''),
('RLV_HR', '101001', '05', 'TBLHLV_COMPARE', 'R', 'Tep doi chieu gia tri thap hoi so', 'Head office low value compare file', ''),
('RLV_HR', '105001', '05', 'TBLHLV_COMPARE', 'R', 'Tep doi chieu gia tri thap hoi so', 'Head office low value compare file', ''),
('RHL_CS', '101001', '04', 'TBLLV_COMPARE_COLLECT', 'R', 'Tep tong doi chieu', 'Compare totals file', ''),
('RHL_CS', '201001', '04', 'TBLHV_COMPARE_COLLECT', 'R', 'Tep tong doi chieu', 'Compare totals file', ''),
('RHL_HS', '101001', '06', 'TBLHLV_COMPARE_COLLECT', 'R', 'Tep tong doi chieu hoi so', 'Head office compare totals file', ''),
('RHL_HS', '201001', '06', 'TBLHHV_COMPARE_COLLECT', 'R', 'Tep tong doi chieu hoi so', 'Head office compare totals file', ''),
('RHV_WN', '202002', '03', 'TBLWARNING_BALANCE', 'R', 'Tep canh bao so du', 'Balance warning file', ''),
('RLV_OW', '104003', '03', 'TBLWARNING_OVERALL_LIMIT', 'R', 'Tep canh bao han muc tong the', 'Overall limit warning file', ''),
('RCMA12', '809002', '08', 'TBLCI_LIST', 'R', 'Danh sach ngan hang', 'Bank list', ''),
('RPRO12', '809001', '08', 'TBLPROVINCE_LIST', 'R', 'Danh muc tinh', 'Province list', '');

-- The message layout of the orders (column LF, HF, PA, HP: the field's place in the message). The
-- head is the one every message starts with, as 004's objMESSAGE lays it out (system, message
-- type, service, status, date, send time, sender code and id, RPC, response code, response time,
-- serial number, process time, TAD), filled by the message builders of 006 and 007 (SYSTEM_CODE,
-- O_RPC_ID, RESPOND_TIME, PROCESS_TIME and TAD_ID are theirs); then the fields of an order as 006's
-- gateway map carries them, with its sizes. MAC and signatures are made over the message and stay
-- out of it.
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, LF, HF, PA, HP) VALUES
('SYSTEM_CODE', 1, 'AN', 4, 'F', 1, 1, 1, 1), ('MSG_TYPE', 2, 'AN', 4, 'F', 2, 2, 2, 2), ('TRX_TYPE', 3, 'AN', 6, 'F', 3, 3, 3, 3),
('ERR_STATUS', 4, 'AN', 4, 'F', 4, 4, 4, 4), ('TRX_DATE', 5, 'AN', 8, 'F', 5, 5, 5, 5), ('SD_TIME', 6, 'AN', 14, 'F', 6, 6, 6, 6),
('O_CI_CODE', 7, 'AN', 12, 'F', 7, 7, 7, 7), ('O_CI_ID', 8, 'AN', 8, 'F', 8, 8, 8, 8), ('O_RPC_ID', 9, 'AN', 5, 'F', 9, 9, 9, 9),
('RESPONSE_CODE', 10, 'AN', 4, 'F', 10, 10, 10, 10), ('RESPOND_TIME', 11, 'AN', 14, 'F', 11, 11, 11, 11), ('SERIAL_NO', 12, 'AN', 8, 'F', 12, 12, 12, 12),
('PROCESS_TIME', 13, 'AN', 14, 'F', 13, 13, 13, 13), ('TAD_ID', 14, 'AN', 5, 'F', 14, 14, 14, 14), ('R_CI_CODE', 15, 'AN', 12, 'F', 15, 15, 15, 15),
('O_INDIRECT_CODE', 16, 'AN', 12, 'F', 16, 16, 16, 16), ('R_INDIRECT_CODE', 17, 'AN', 12, 'F', 17, 17, 17, 17), ('FEE_CI_CODE', 18, 'AN', 12, 'F', 18, 18, 18, 18),
('CURRENCY', 19, 'AN', 3, 'F', 19, 19, 19, 19), ('AMOUNT', 20, 'N', 22, 'T', 20, 20, 20, 20), ('SD_NAME', 21, 'AN', 70, 'F', 21, 21, 21, 21),
('SD_ADDR', 22, 'AN', 100, 'F', 22, 22, 22, 22), ('SD_ACCNT', 23, 'AN', 25, 'F', 23, 23, 23, 23), ('RV_NAME', 24, 'AN', 70, 'F', 24, 24, 24, 24),
('RV_ADDR', 25, 'AN', 100, 'F', 25, 25, 25, 25), ('RV_ACCNT', 26, 'AN', 25, 'F', 26, 26, 26, 26), ('CONTENT', 27, 'AN', 210, 'F', 27, 27, 27, 27),
('OPERT1', 28, 'AN', 2, 'F', 28, 28, 28, 28), ('OPERT2', 29, 'AN', 3, 'F', 29, 29, 29, 29), ('RELATION_NO', 30, 'AN', 40, 'F', 30, 30, 30, 30),
('SD_IDENTIFY', 31, 'AN', 25, 'F', 31, 31, 31, 31), ('RV_IDENTIFY', 32, 'AN', 25, 'F', 32, 32, 32, 32), ('FEE_FLAG', 33, 'AN', 1, 'F', 33, 33, 33, 33),
('REFERENCE', 34, 'AN', 100, 'F', 34, 34, 34, 34), ('TAX_CODE', 35, 'AN', 25, 'F', 35, 35, 35, 35), ('SD_CODE', 36, 'AN', 20, 'F', 36, 36, 36, 36),
('RV_CODE', 37, 'AN', 20, 'F', 37, 37, 37, 37);
-- The layouts of the other services, built as those of the orders: the common head (FIELD_NO 1 to
-- 14), then the fields of the service's own row as the site's and the gateway's fcnGetDataTrx
-- select it (the receiving bank, the message it refers to, its reason or content), with the sizes
-- of 006's gateway maps (reasons and contents 210, amounts 22 in minor units). The orders carry the
-- receiving bank's id last, which a received order needs (incoming approval and reconciliation
-- filter on R_CI_ID). The replies to the inquiries come back in the request's layout, read by
-- position (objCom: OI limits from 111, BI balances from 111, the original's result at 158 for LI
-- and 172 for HI, after HI's process time at 111, and HI's queue reason at 216); the warnings and
-- catalogues are the layouts of the lines of their files; HL is the citizen-budget message of
-- fcnMakeMessageMLNS (receiver, RPC, then its content from 130).
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET LC = FIELD_NO, HC = FIELD_NO, LA = FIELD_NO, LU = FIELD_NO, HA = FIELD_NO, HU = FIELD_NO,
  LM = FIELD_NO, HM = FIELD_NO, LS = FIELD_NO, HS = FIELD_NO, LR = FIELD_NO, HR = FIELD_NO, LE = FIELD_NO, HE = FIELD_NO, LT = FIELD_NO, HT = FIELD_NO,
  WR = FIELD_NO, WN = FIELD_NO, OI = FIELD_NO, OW = FIELD_NO, BI = FIELD_NO, LI = FIELD_NO, HI = FIELD_NO, RC = FIELD_NO, HL = FIELD_NO
WHERE FIELD_NO BETWEEN 1 AND 14;
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET LC = 15, HC = 15, LA = 15, LU = 15, HA = 15, HU = 15, LM = 15, HM = 15, LS = 15, HS = 15,
  LR = 15, HR = 15, LE = 15, HE = 15, LT = 15, HT = 15, LI = 21, HI = 22 WHERE FIELD_CODE = 'R_CI_CODE';
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET LI = 22, HI = 23 WHERE FIELD_CODE = 'O_INDIRECT_CODE';
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET LI = 23, HI = 24 WHERE FIELD_CODE = 'R_INDIRECT_CODE';
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, LF, HF, PA, HP, LC, HC, LA, LU, HA, HU, LM, HM, LS, HS, LR, HR, LE, HE, LT, HT, WN, OW, HL) VALUES
('R_CI_ID', 38, 'AN', 8, 'F', 38, 38, 38, 38, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 16, 15, 15, 16);
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, LC, HC, LA, LU, HA, HU, LM, HM, LR, HR, LE, HE, LT, HT, LI, HI, HL) VALUES
('TRX_TYPE_ORG', 39, 'AN', 6, 'F', 17, 17, 17, 17, 17, 17, 17, 17, 17, 17, NULL, NULL, NULL, NULL, 15, 16, 15),
('TRX_DATE_ORG', 40, 'AN', 8, 'F', 18, 18, 18, 18, 18, 18, 18, 18, 18, 18, NULL, NULL, NULL, NULL, 16, 17, NULL),
('O_CI_ID_ORG', 41, 'AN', 8, 'F', 19, 19, 19, 19, 19, 19, 19, 19, 19, 19, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('SERIAL_NO_ORG', 42, 'AN', 8, 'F', 20, 20, 20, 20, 20, 20, 20, 20, 20, 20, NULL, NULL, NULL, NULL, 17, 18, NULL),
('CURRENCY_CODE_ORG', 51, 'AN', 3, 'F', 21, 21, 21, 21, 21, 21, NULL, NULL, 21, 21, 21, 21, 21, 21, 18, 19, NULL),
('AMOUNT_ORG', 52, 'N', 22, 'T', 22, 22, 22, 22, 22, 22, NULL, NULL, 22, 22, 22, 22, 22, 22, 19, 20, NULL);
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, LS, HS, LE, HE, LT, HT) VALUES
('LET_TRX_TYPE', 43, 'AN', 6, 'F', 17, 17, NULL, NULL, NULL, NULL), ('LET_TRX_DATE', 44, 'AN', 8, 'F', 18, 18, NULL, NULL, NULL, NULL),
('LET_O_CI_ID', 45, 'AN', 8, 'F', 19, 19, NULL, NULL, NULL, NULL), ('LET_SERIAL_NO', 46, 'AN', 8, 'F', 20, 20, NULL, NULL, NULL, NULL),
('RET_TRX_TYPE', 47, 'AN', 6, 'F', NULL, NULL, 17, 17, 17, 17), ('RET_TRX_DATE', 48, 'AN', 8, 'F', NULL, NULL, 18, 18, 18, 18),
('RET_O_CI_ID', 49, 'AN', 8, 'F', NULL, NULL, 19, 19, 19, 19), ('RET_SERIAL_NO', 50, 'AN', 8, 'F', NULL, NULL, 20, 20, 20, 20);
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, LC, HC, LA, LU, HA, HU, LR, HR, LE, HE, LT, HT, LM, HM, LS, HS) VALUES
('CANCEL_REASON', 53, 'AN', 210, 'F', 23, 23, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('REJECT_REASON', 54, 'AN', 210, 'F', NULL, NULL, 23, 23, 23, 23, NULL, NULL, 23, 23, 23, 23, NULL, NULL, NULL, NULL),
('RETURN_REASON', 55, 'AN', 210, 'F', NULL, NULL, NULL, NULL, NULL, NULL, 23, 23, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('LETTER_CONTENT', 56, 'AN', 210, 'F', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 21, 21, 21, 21);
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, WR, BI, OI, WN, OW, LI, HI, RC, HL) VALUES
('WARN_AMT_1', 57, 'N', 22, 'T', 15, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('WARN_AMT_2', 58, 'N', 22, 'T', 16, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('WARN_AMT_3', 59, 'N', 22, 'T', 17, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('FINISH_RESG_TIME', 60, 'AN', 14, 'F', 18, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('BALANCE_AMT', 61, 'N', 22, 'T', NULL, 15, NULL, 16, NULL, NULL, NULL, NULL, NULL),
('OVERDRAF_AMT', 62, 'N', 22, 'T', NULL, 16, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('DR_SUM', 63, 'N', 22, 'T', NULL, 17, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('CR_SUM', 64, 'N', 22, 'T', NULL, 18, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('WAIT_DR_SUM', 65, 'N', 22, 'T', NULL, 19, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('WAIT_CR_SUM', 66, 'N', 22, 'T', NULL, 20, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
('OVERALL_LIMIT', 67, 'N', 22, 'T', NULL, NULL, 15, NULL, 16, NULL, NULL, NULL, NULL),
('CURRENT_LIMIT', 68, 'N', 22, 'T', NULL, NULL, 16, NULL, 17, NULL, NULL, NULL, NULL),
('WARNING_TIME', 69, 'AN', 14, 'F', NULL, NULL, NULL, 17, 18, NULL, NULL, NULL, NULL),
('WARNING_AMT', 70, 'N', 22, 'T', NULL, NULL, NULL, 18, NULL, NULL, NULL, NULL, NULL),
('WARNING_LEVEL', 71, 'AN', 1, 'F', NULL, NULL, NULL, 19, NULL, NULL, NULL, NULL, NULL),
('CURRENT_WARN_LEVEL', 72, 'AN', 3, 'F', NULL, NULL, NULL, NULL, 19, NULL, NULL, NULL, NULL),
('WARNING_COUNT', 73, 'N', 4, 'F', NULL, NULL, NULL, NULL, 20, NULL, NULL, NULL, NULL),
('BALANCE_TIME', 74, 'AN', 14, 'F', NULL, NULL, NULL, NULL, NULL, NULL, 15, NULL, NULL),
('RESPONSE_CODE_ORG', 75, 'AN', 4, 'F', NULL, NULL, NULL, NULL, NULL, 20, 21, NULL, NULL),
('RESULT_PROCESS', 76, 'AN', 4, 'F', NULL, NULL, NULL, NULL, NULL, 24, 25, NULL, NULL),
('QUEUE_REASON', 77, 'AN', 1, 'F', NULL, NULL, NULL, NULL, NULL, 25, 26, NULL, NULL),
('RESPOND_FILE', 78, 'AN', 10, 'F', NULL, NULL, NULL, NULL, NULL, NULL, NULL, 15, NULL),
('R_RPC_ID', 79, 'AN', 5, 'F', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 17),
('CONTENT_EX', 80, 'AN', 3000, 'F', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 18);
-- The catalogues: the lines of the bank list (MA) and of the province list (SY).
INSERT INTO TBLTRANSACTIONMESSAGEFORMAT (FIELD_CODE, FIELD_NO, FIELD_TYPE, FIELD_SIZE, MONEYFIELD, MA, TBLCI_LIST, SY, TBLPROVINCE_LIST) VALUES
('CI_ID', 81, 'AN', 8, 'F', 1, 1, NULL, NULL), ('CI_CODE', 82, 'AN', 12, 'F', 2, 2, NULL, NULL),
('CI_SYSTEM_ID', 83, 'AN', 3, 'F', 3, 3, NULL, NULL), ('SERVER_ID', 84, 'AN', 2, 'F', 4, 4, NULL, NULL),
('PROVINCE_ID', 85, 'AN', 4, 'F', 5, 5, 1, 1), ('CI_TYPE', 86, 'AN', 1, 'F', 6, 6, NULL, NULL),
('CI_CLASS', 87, 'AN', 1, 'F', 7, 7, NULL, NULL), ('DIRECT_TYPE', 88, 'AN', 1, 'F', 8, 8, NULL, NULL),
('USED', 89, 'AN', 1, 'F', 9, 9, NULL, NULL), ('CI_NAME', 90, 'AN', 70, 'F', 10, 10, NULL, NULL),
('BRANCH_NAME', 91, 'AN', 70, 'F', 11, 11, NULL, NULL), ('ADDRESS', 92, 'AN', 100, 'F', 12, 12, NULL, NULL),
('PHONE_NUMBER', 93, 'AN', 20, 'F', 13, 13, NULL, NULL), ('PROVINCE_NAME', 94, 'AN', 50, 'F', NULL, NULL, 2, 2);
-- The file kinds' tables (the table-named columns): which fields of a received line are stored
-- in the table the line's TRX_TYPE names (any nonzero value).
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLTRANSACTIONMSG_ORG = FIELD_NO, TBLHV_COMPARE = FIELD_NO, TBLLV_COMPARE = FIELD_NO, TBLHHV_COMPARE = FIELD_NO, TBLHLV_COMPARE = FIELD_NO
WHERE LF > 0 AND FIELD_CODE NOT IN ('SYSTEM_CODE', 'O_CI_CODE', 'O_RPC_ID', 'RESPOND_TIME', 'PROCESS_TIME', 'R_CI_CODE', 'O_INDIRECT_CODE', 'R_INDIRECT_CODE', 'FEE_CI_CODE');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLHV_COMPARE = NULL, TBLLV_COMPARE = NULL, TBLHHV_COMPARE = NULL, TBLHLV_COMPARE = NULL WHERE FIELD_CODE IN ('MSG_TYPE', 'SD_TIME');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLLETTER_MSG = FIELD_NO, TBLLETTER_MSGX = FIELD_NO, TBLFUND_RETURN = FIELD_NO, TBLFUND_RETURNX = FIELD_NO, TBLPRE_AUTH_DEBITX = FIELD_NO, TBLCANCEL_TRX = FIELD_NO
WHERE FIELD_CODE IN ('MSG_TYPE', 'TRX_TYPE', 'ERR_STATUS', 'TRX_DATE', 'SD_TIME', 'O_CI_ID', 'RESPONSE_CODE', 'SERIAL_NO', 'R_CI_ID');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLCANCEL_TRX = NULL WHERE FIELD_CODE IN ('O_CI_ID', 'R_CI_ID');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLLETTER_MSG = FIELD_NO WHERE FIELD_CODE IN ('TRX_TYPE_ORG', 'TRX_DATE_ORG', 'O_CI_ID_ORG', 'SERIAL_NO_ORG', 'LETTER_CONTENT');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLLETTER_MSGX = FIELD_NO WHERE FIELD_CODE IN ('LET_TRX_TYPE', 'LET_TRX_DATE', 'LET_O_CI_ID', 'LET_SERIAL_NO', 'LETTER_CONTENT');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLFUND_RETURN = FIELD_NO WHERE FIELD_CODE IN ('TRX_TYPE_ORG', 'TRX_DATE_ORG', 'O_CI_ID_ORG', 'SERIAL_NO_ORG', 'AMOUNT_ORG', 'RETURN_REASON');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLFUND_RETURNX = FIELD_NO WHERE FIELD_CODE IN ('RET_TRX_TYPE', 'RET_TRX_DATE', 'RET_O_CI_ID', 'RET_SERIAL_NO', 'REJECT_REASON');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLPRE_AUTH_DEBITX = FIELD_NO WHERE FIELD_CODE IN ('TRX_DATE_ORG', 'O_CI_ID_ORG', 'SERIAL_NO_ORG', 'REJECT_REASON');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLCANCEL_TRX = FIELD_NO WHERE FIELD_CODE IN ('SERIAL_NO_ORG', 'CANCEL_REASON');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLWARNING_BALANCE = FIELD_NO
WHERE FIELD_CODE IN ('MSG_TYPE', 'TRX_TYPE', 'ERR_STATUS', 'TRX_DATE', 'RESPONSE_CODE', 'SERIAL_NO', 'R_CI_ID', 'BALANCE_AMT', 'WARNING_TIME', 'WARNING_AMT', 'WARNING_LEVEL');
UPDATE TBLTRANSACTIONMESSAGEFORMAT SET TBLWARNING_OVERALL_LIMIT = FIELD_NO
WHERE FIELD_CODE IN ('MSG_TYPE', 'TRX_TYPE', 'ERR_STATUS', 'TRX_DATE', 'RESPONSE_CODE', 'SERIAL_NO', 'R_CI_ID', 'WARNING_TIME', 'OVERALL_LIMIT', 'CURRENT_LIMIT', 'CURRENT_WARN_LEVEL', 'WARNING_COUNT');

INSERT INTO TBLACTION (ACTION_ID, NAME_V, NAME_E) VALUES
('NEW', 'Them', 'New'), ('EDIT', 'Sua', 'Edit'), ('DELETE', 'Xoa', 'Delete'), ('VIEW', 'Xem', 'View'),
('SAVE', 'Ghi', 'Save'), ('PRINT', 'In', 'Print'), ('COMPARE', 'Doi chieu', 'Compare'), ('QUERY', 'Truy van', 'Query');

INSERT INTO TBLUSER (USER_ID, USER_NAME, DESCRIPTION, CHANGE_PASSWORD_AT_NEXT_LOGIN, PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, DATE_OF_BIRTH, IS_LOCKED, PASSWORDS, PASSWORDS1, PASSWORDS2, MALE, MULTI_APP) VALUES
('admin', 'Quan tri', 'Nguoi quan tri', '0', 36500, '20240101000000', '19800101', '0', 'E49FA764D48982186F4D13C3D265C1D4', '', '', '1', '1');
INSERT INTO TBLGROUP (GROUP_ID, GROUP_NAME, DESCRIPTION, DATE_CREATED, IS_LOCKED) VALUES (1, 'QUANTRI', 'Nhom quan tri', '20240101', '0');
INSERT INTO TBLUSER_GROUP (USER_ID, GROUP_ID, USED) VALUES ('admin', 1, '1');
INSERT INTO TBLHDD_SERIAL (HDD_ID, COMPUTER_NAME, HDD_SERIAL, IS_LOCKED) VALUES (1, 'localhost', 'CITAD-DEV', '0');
INSERT INTO TBLGENID (TABLENAME, CURRENTID) VALUES ('TBLHDD_SERIAL', 1), ('TBLGROUP', 1);

-- The menu: top entries (PARENT_ID 0) and pages under Modules/ (PATH). MENU_ID is the number the
-- page checks (CitadMenuID). RUN_AT 'C': the rights trees of UserDetail and Group_RIGHT show only
-- these. MENU_TYPE 1: a menu whose rights are services (TBLMENU_SERVICE + TBLGROUP_RIGHT);
-- 0: a menu whose rights are the actions of its ACTION_RIGHT (TBLMENU_GROUP). Group 1 has them all.
INSERT INTO TBLMENU_LIST (MENU_ID, PARENT_ID, MENU_NAME_V, MENU_NAME_E, MENU_TYPE, ACTION_RIGHT, RUN_AT, VISIBLE, PATH, SQ) VALUES
(1, 0, 'He thong', 'System', 0, '', 'C', '1', '', 1),
(25, 0, 'Giao dich di', 'Outgoing transactions', 0, '', 'C', '1', '', 2),
(42, 0, 'Giao dich den', 'Incoming transactions', 0, '', 'C', '1', '', 3),
(56, 0, 'Tra cuu', 'Lookup', 0, '', 'C', '1', '', 4),
(13, 1, 'Nguoi su dung', 'Users', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'TaoNguoiSuDung/UserList.aspx', 11),
(14, 1, 'Nhom nguoi su dung', 'Groups', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'TaoNhomNguoiSuDung/GroupList.aspx', 12),
(16, 1, 'May tham gia he thong', 'PCs', 0, 'NEW|EDIT|DELETE|VIEW|QUERY|', 'C', '1', 'MayThamGiaHeThong/PCList.aspx', 13),
(74, 1, 'Thay doi mat khau', 'Change password', 0, 'EDIT|VIEW|', 'C', '1', 'Login/ChangePass.aspx', 14),
(76, 1, 'Thiet lap tham so moi truong', 'System settings', 0, 'EDIT|', 'C', '1', 'ThongTinHeThongNganHang/frmEnv_Control_List.aspx', 15),
(6, 1, 'Thong tin he thong ngan hang', 'Bank system information', 0, 'SAVE|', 'C', '1', 'ThongTinHeThongNganHang/frmCIInformation.aspx', 16),
(80, 1, 'Cau hinh ket noi', 'Connection settings', 0, 'SAVE|', 'C', '1', 'Config/Config.aspx', 17),
(5, 1, 'Bang ma ngan hang', 'Bank codes', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'BangMaNganHang/frmCIList.aspx', 18),
(8, 1, 'Loai nghiep vu 1', 'Operation types 1', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'LoaiNghiepVu/frmOperation1List.aspx', 19),
(9, 1, 'Loai nghiep vu 2', 'Operation types 2', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'LoaiNghiepVu/frmOperation2List.aspx', 20),
(11, 1, 'Xac dinh yeu to kiem tra', 'Check items', 0, 'SAVE|', 'C', '1', 'XacPelroroYeuToKiemTra/TransactionCofirmDefine.aspx', 21),
(12, 1, 'Nhap luy ke', 'Cumulative input', 0, 'SAVE|', 'C', '1', 'NhapLuyKe/NhapLuyKe.aspx', 22),
(62, 1, 'Ma tin dien tra loi tu RPC', 'RPC response codes', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'TinhTrangDichVuVaThongBaoLoi/frmMsgStatusRPC.aspx', 23),
(63, 1, 'Trang thai tin dien', 'Message statuses', 0, 'EDIT|', 'C', '1', 'TinhTrangDichVuVaThongBaoLoi/frmMsgStatus.aspx', 24),
(64, 1, 'Ma dich vu', 'Service codes', 0, 'EDIT|', 'C', '1', 'TinhTrangDichVuVaThongBaoLoi/frmService.aspx', 25),
(65, 1, 'Cac file giao dich', 'Transaction files', 0, 'VIEW|', 'C', '1', 'TinhTrangDichVuVaThongBaoLoi/frmFileTrx.aspx', 26),
(71, 1, 'Tao yeu cau khoi phuc du lieu tu RPC', 'New RPC recovery request', 0, 'NEW|EDIT|DELETE|', 'C', '1', 'TaoYeuCauKhoiPhucDuLieuTuRPC/frmRestoreFromRPCCreate_List.aspx', 27),
(72, 1, 'Kiem soat yeu cau khoi phuc du lieu tu RPC', 'Approve RPC recovery requests', 0, 'EDIT|', 'C', '1', 'KiemSoatYeuCauKhoiPhucDuLieuTuRPC/frmRestoreFromRPCApprove_List.aspx', 28),
(78, 1, 'Giam sat truy cap ung dung', 'Application access monitor', 0, 'DELETE|QUERY|', 'C', '1', 'GiamSatTruyCapUngDung/frmUsing.aspx', 29),
(20, 1, 'Mo khoa truy cap ung dung', 'Unlock application access', 0, 'DELETE|QUERY|', 'C', '1', '', 30),
(26, 25, 'Tao lenh chuyen tien', 'New transfer', 1, 'NEW|EDIT|DELETE|SAVE|PRINT|', 'C', '1', 'TaoLenhChuyenTien/frmOrg.aspx', 31),
(27, 25, 'Kiem tra lenh chuyen tien', 'Check transfers', 1, 'EDIT|', 'C', '1', 'KiemTraLenhChuyenTien/frmConf.aspx', 32),
(28, 25, 'Kiem soat lenh chuyen tien', 'Approve transfers', 1, 'EDIT|', 'C', '1', 'KiemSoatLenhChuyenTien/frmApprove.aspx', 33),
(73, 25, 'Gui lai lenh chuyen di', 'Resend outgoing transfers', 0, 'EDIT|', 'C', '1', 'GuiLaiLenhChuyenDi/frmReply_Trx.aspx', 34),
(30, 25, 'Lenh chuyen tien di cho xu ly', 'Outgoing orders without response', 0, 'VIEW|EDIT|PRINT|', 'C', '1', 'LenhChuyenTienDiChoXuLy/NoResponse.aspx', 35),
(31, 25, 'Tao yeu cau huy giao dich', 'New cancel request', 1, 'NEW|EDIT|DELETE|SAVE|PRINT|', 'C', '1', 'TaoLenhHuyGiaoDich/Cancel.aspx', 36),
(32, 25, 'Kiem soat yeu cau huy giao dich', 'Approve cancel requests', 1, 'EDIT|PRINT|', 'C', '1', 'KiemSoatLenhHuyGiaoDich/AppCancel.aspx', 37),
(33, 25, 'Tao lenh hoan chuyen', 'New fund return', 1, 'NEW|EDIT|DELETE|SAVE|PRINT|', 'C', '1', 'TaoLenhHoanChuyen/frmFundReturnCreate_List.aspx', 38),
(34, 25, 'Kiem soat lenh hoan chuyen', 'Approve fund returns', 1, 'EDIT|PRINT|', 'C', '1', 'KiemSoatLenhHoanChuyen/frmFundReturnApprove_List.aspx', 39),
(35, 25, 'Tao lenh tra soat', 'New letter', 1, 'NEW|EDIT|DELETE|SAVE|PRINT|', 'C', '1', 'TaoLenhTraSoat/frmLetterMsgCreate_List.aspx', 40),
(36, 25, 'Kiem soat lenh tra soat', 'Approve letters', 1, 'EDIT|PRINT|', 'C', '1', 'KiemSoatLenhTraSoat/frmLetterMsgApprove_List.aspx', 41),
(37, 25, 'Tao lenh dang ky canh bao', 'New warning registration', 0, 'NEW|EDIT|DELETE|SAVE|', 'C', '1', 'TaoLenhDangKyCanhBao/frmRegWarning.aspx', 42),
(38, 25, 'Kiem soat lenh dang ky canh bao', 'Approve warning registrations', 0, 'EDIT|', 'C', '1', 'KiemSoatLenhDangKyCanhBao/frmAppWarning.aspx', 43),
(39, 25, 'Van tin han muc tong the', 'Overall limit inquiry', 0, 'NEW|DELETE|', 'C', '1', 'VanTinHanMucTongThe/frmINQ_Overall_Limit.aspx', 44),
(41, 25, 'Van tin so du tai khoan quyet toan', 'Settlement balance inquiry', 0, 'NEW|DELETE|', 'C', '1', 'VanTinSoDuTaiKhoanQuyetToanVaHanMucThauChi/frmINQ_Balance.aspx', 45),
(43, 42, 'Kiem soat lenh chuyen den', 'Approve incoming transfers', 1, 'EDIT|PRINT|', 'C', '1', 'KiemSoatLenhChuyenDen/frmApprove_TrxIncom.aspx', 46),
(44, 42, 'Tao tra loi lenh chuyen no den', 'Reply to incoming debits', 1, 'NEW|EDIT|', 'C', '1', 'TaoTraLoiLenhChuyenNoDenKhongXacNhan/frmTrx_PAD_C.aspx', 47),
(45, 42, 'Duyet tra loi lenh chuyen no den', 'Approve replies to incoming debits', 1, 'EDIT|', 'C', '1', 'DuyetTraLoiLenhChuyenNoDenKhongXacNhan/Trx_PAD_A.aspx', 48),
(46, 42, 'Tao tra loi tra soat den', 'Reply to incoming letters', 1, 'NEW|EDIT|PRINT|', 'C', '1', 'TaoTraLoiTraSoatDen/DanhSachLenhTraSoatDen.aspx', 49),
(47, 42, 'Duyet tra loi tra soat den', 'Approve letter replies', 1, 'EDIT|PRINT|', 'C', '1', 'DuyetTraLoiTraSoatDen/frmTrx_LM_A.aspx', 50),
(48, 42, 'Tao tra loi yeu cau hoan chuyen den', 'Reply to incoming fund returns', 1, 'NEW|EDIT|PRINT|', 'C', '1', 'TaoTraLoiYeuCauHoanChuyenDen/frmTrx_FR_C.aspx', 51),
(49, 42, 'Duyet tra loi yeu cau hoan chuyen den', 'Approve fund return replies', 1, 'EDIT|PRINT|', 'C', '1', 'DuyetTraLoiYeuCauHoanChuyenDen/frmTrx_FR_A.aspx', 52),
(55, 56, 'Tra cuu du lieu', 'Data lookup', 1, 'VIEW|PRINT|', 'C', '1', 'TraCuuDuLieu/frmLookUp_Trx.aspx', 61),
(54, 56, 'In giay bao', 'Print advice notes', 1, 'VIEW|PRINT|', 'C', '1', 'InGiayBao/InGiayBao.aspx', 62),
(84, 56, 'In yeu cau tra soat', 'Print letters', 0, 'VIEW|PRINT|', 'C', '1', 'InYeuCauTraSoat/InYeuCauTraSoat.aspx', 63),
(52, 56, 'Bang ke giao dich trong ngay', 'Daily transaction list', 0, 'VIEW|PRINT|', 'C', '1', 'BangKeGiaoDichTrongNgay/BangKeGiaoDichTrongNgay.aspx', 64),
(53, 56, 'Bang ket qua giao dich cuoi ngay', 'End of day results', 0, 'QUERY|PRINT|', 'C', '1', 'BangKetQuaGiaoDichCuoiNgay/BangKetQuaGiaoDichCuoiNgay.aspx', 65),
(51, 56, 'Doi chieu', 'Compare', 0, 'VIEW|PRINT|COMPARE|', 'C', '1', 'DoiChieu/Compare.aspx', 66),
(88, 56, 'Bang ke thanh toan trai phieu Chinh phu', 'Government bond payments', 0, 'PRINT|', 'C', '1', 'ZENTARELGovBond/ZENTARELGovBond.aspx', 67),
(59, 56, 'Theo doi xu ly qua CIGATEWAY', 'CIGATEWAY processing', 0, 'VIEW|PRINT|', 'C', '1', 'CIGATEWAY_Monitoring/frmCIGateWayProc.aspx', 68),
(29, 56, 'Theo doi tra soat qua CIGATEWAY', 'CIGATEWAY letters', 0, 'VIEW|', 'C', '1', 'CIGATEWAY_Monitoring/frmLetterGWMonitoring.aspx', 69),
(69, 56, 'Canh bao han muc tong the', 'Overall limit warnings', 0, 'VIEW|', 'C', '1', 'CanhBaoHanMucTongThe/frmWarning_Overall_Limit.aspx', 70),
(70, 56, 'Canh bao so du tai khoan quyet toan', 'Settlement balance warnings', 0, 'VIEW|', 'C', '1', 'CanhBaoSoDuTaiKhoan/frmWarning.aspx', 71),
(21, 56, 'Thong ke truy cap ung dung', 'Application access statistics', 0, 'PRINT|QUERY|', 'C', '1', 'ThongKeTruyCapUngDung/frmUserLog.aspx', 72),
(22, 56, 'Thong ke het han mat khau', 'Password expiry', 0, 'VIEW|PRINT|QUERY|', 'C', '1', 'ThongKeHetHanMatKhau/PasswordExpire.aspx', 73),
(23, 56, 'Thong ke khong su dung chuong trinh', 'Users not using', 0, 'VIEW|PRINT|QUERY|', 'C', '1', 'ThongKeKhongSuDungChuongTrinh/NotUsing.aspx', 74),
(24, 56, 'Thong ke thong tin su dung chuong trinh', 'Program use', 0, 'VIEW|PRINT|QUERY|', 'C', '1', 'ThongKeThongTinSuDungChuongTrinh/Audit.aspx', 75);
INSERT INTO TBLMENU_GROUP (MENU_ID, GROUP_ID, ACTION_RIGHT, USED)
SELECT MENU_ID, 1, ACTION_RIGHT, '1' FROM TBLMENU_LIST WHERE MENU_TYPE = 0;
-- The services of the service menus (RIGHT_ID = MENU_ID * 100 + n), all granted to group 1.
INSERT INTO TBLMENU_SERVICE (RIGHT_ID, MENU_ID, TRX_TYPE) VALUES
(2601, 26, '101001'), (2602, 26, '201001'), (2701, 27, '101001'), (2702, 27, '201001'), (2801, 28, '101001'), (2802, 28, '201001'),
(3101, 31, '101006'), (3102, 31, '201006'), (3201, 32, '101006'), (3202, 32, '201006'),
(3301, 33, '109001'), (3302, 33, '209001'), (3401, 34, '109001'), (3402, 34, '209001'),
(3501, 35, '106001'), (3502, 35, '206001'), (3601, 36, '106001'), (3602, 36, '206001'),
(4301, 43, '101001'), (4302, 43, '201001'), (4303, 43, '105001'), (4304, 43, '205001'),
(4305, 43, '106001'), (4306, 43, '206001'), (4307, 43, '109001'), (4308, 43, '209001'),
(4401, 44, '105003'), (4402, 44, '105004'), (4403, 44, '205003'), (4404, 44, '205004'),
(4501, 45, '105003'), (4502, 45, '105004'), (4503, 45, '205003'), (4504, 45, '205004'),
(4601, 46, '106002'), (4602, 46, '206002'), (4701, 47, '106002'), (4702, 47, '206002'),
(4801, 48, '109002'), (4802, 48, '209002'), (4803, 48, '109003'), (4804, 48, '209003'),
(4901, 49, '109002'), (4902, 49, '209002'), (4903, 49, '109003'), (4904, 49, '209003'),
(5401, 54, '101001'), (5402, 54, '201001'), (5403, 54, '106001'), (5404, 54, '206001'),
(5501, 55, '101001'), (5502, 55, '201001'), (5503, 55, '106001'), (5504, 55, '206001'), (5505, 55, '109001'), (5506, 55, '209001');
INSERT INTO TBLGROUP_RIGHT (RIGHT_ID, GROUP_ID, USED) SELECT RIGHT_ID, 1, '1' FROM TBLMENU_SERVICE;
-- The replies to the bank's own debit orders, letters and fund returns, approved in menu 43.
INSERT INTO TBLMENU_SERVICE (RIGHT_ID, MENU_ID, TRX_TYPE) VALUES
(4309, 43, '105003'), (4310, 43, '105004'), (4311, 43, '205003'), (4312, 43, '205004'), (4313, 43, '106002'),
(4314, 43, '206002'), (4315, 43, '109002'), (4316, 43, '109003'), (4317, 43, '209002'), (4318, 43, '209003');
INSERT INTO TBLGROUP_RIGHT (RIGHT_ID, GROUP_ID, USED) SELECT RIGHT_ID, 1, '1' FROM TBLMENU_SERVICE WHERE RIGHT_ID BETWEEN 4309 AND 4318;
-- The ids the code writes to TBLUSER_LOG for log-out (3) and log-in (81), named for frmUserLog and
-- shown in no menu; and the screens that no other menu row reaches. The convert page lists what
-- menu 27 grants, the gateway failures check menu 59, the take-back mode (ReMAC) menu 43.
INSERT INTO TBLMENU_LIST (MENU_ID, PARENT_ID, MENU_NAME_V, MENU_NAME_E, MENU_TYPE, ACTION_RIGHT, RUN_AT, VISIBLE, PATH, SQ) VALUES
(3, 0, 'Dang xuat', 'Log out', 0, '', 'C', '0', '', 90),
(81, 0, 'Dang nhap', 'Log in', 0, '', 'C', '0', '', 91),
(82, 25, 'Chuyen doi lenh gia tri thap sang gia tri cao', 'Convert low value orders to high value', 0, 'EDIT|', 'C', '1', 'ChuyenDoiTuLVSangHV/frmConvertLVtoHV.aspx', 46),
(83, 25, 'Khoa/mo khoa giao dich', 'Lock and unlock transactions', 0, 'EDIT|', 'C', '1', 'KhoaMoKhoaGiaoDich/KhoaMoKhoaGiaoDich.aspx', 47),
(85, 25, 'Tinh trang giao dich gui di', 'Send queue', 0, 'VIEW|', 'C', '1', 'TinhTrangGiaoDichGuiDi/frmMessageQueue.aspx', 48),
(87, 42, 'Thoai duyet lenh chuyen den', 'Take back incoming approvals', 0, 'EDIT|', 'C', '1', 'KiemSoatLenhChuyenDen/frmApprove_TrxIncom.aspx?ReMAC=1', 53),
(89, 56, 'Tra cuu giao dich MLNS', 'MLNS transaction lookup', 0, 'VIEW|', 'C', '1', 'TraCuuDuLieu/frmLookUpTrx_MLNS.aspx', 76),
(90, 56, 'Tra cuu he thong hop tac thu', 'Collaborative collection lookup', 0, 'VIEW|', 'C', '1', 'TraCuuDuLieu/frmCollaborationCollect.aspx', 77),
(91, 56, 'Tra cuu thong tin chung thu', 'Certificate lookup', 0, 'VIEW|', 'C', '1', 'TraCuuDuLieu/frmCertInfo.aspx', 78),
(92, 56, 'Giao dich xu ly khong thanh cong qua CIGATEWAY', 'CIGATEWAY failures', 0, 'VIEW|', 'C', '1', 'CIGATEWAY_Monitoring/frmCIGateWayProcError.aspx', 79),
(93, 56, 'Xuat lai giao dich den qua CIGATEWAY', 'Export incoming transactions again', 0, 'EDIT|', 'C', '1', 'CIGATEWAY_Monitoring/frmExport.aspx', 80);
INSERT INTO TBLMENU_GROUP (MENU_ID, GROUP_ID, ACTION_RIGHT, USED)
SELECT MENU_ID, 1, ACTION_RIGHT, '1' FROM TBLMENU_LIST WHERE MENU_ID IN (82, 83, 85, 87, 89, 90, 91, 92, 93);
INSERT INTO TBLENV_CONTROL (TYPE, VALUE, UNIT, DESCRIPTION, DISPLAY) VALUES
('FILE_PERCENT', '100', '', 'Ty le file', '0'),
('PERIOD_NORMAL', '5', 's', 'Chu ky gui', '0'),
('PHONE_NUMBER', '', '', 'So dien thoai quay so', '0'),
('ROUTING_CODE', '000000000000000000000000000000', '', 'Ma dinh tuyen', '0'),
('ERROR_CODE', '0000', '', 'Ma loi', '0'),
('OPTION_CODE', '00000000', '', 'Ma tuy chon', '0'),
('TRX_LOOP', '3', '', 'So lan lap', '0'),
('POS_TRX_DATE', '18', '', 'Vi tri ngay giao dich trong dien', '0'),
('MSG_TYPE_FTL', '4001', '', 'Loai dien truyen file', '0'),
('DIALUP_USER', '', '', 'Tai khoan quay so', '0'),
('DIALUP_PASS', '', '', 'Mat khau quay so', '0'),
('MODEM_TYPE', '', '', 'Modem', '0');
-- The gateway's file layouts (006 reads them over this schema's connection): the bank's orders
-- that its core system drops for the gateway (FILECODE 01CIOCS, direction 0, the new style), and
-- the orders to the bank that the gateway writes for the core system (01GWINC, direction 1). One
-- order a line, the fields as "|" + three-digit field code + value, the codes those of the
-- gateway's import table (F3 = TRX_TYPE ...).
INSERT INTO TBLFILES_DEFINE (FILEID, FILEDIRECTION, FILENAMEFORMAT, FILETYPE, MSGLENGTH, FILESPLITER, LINESPLITER, READINGMETHOD, READINGMETHODLENGTH, HEADER, FOOTER, FILEENCODE, ROWENCODE, LINECOUNT, TABLENAME, "CONDITION", PREFIX, SURFIX, FILEMAC, MACFORMAT, FILECODE, UFLAG) VALUES
(1, '0', 'VCIOCS#DyyyyMMdd#N4', '0', 0, CHR(13) || CHR(10), '|', '0', 3, '', '', '5', '', 0, 'TBLTRANSACTIONMSG_GTW', '', '', '', '0', '', '01CIOCS', '1'),
(2, '1', 'VGWINC#DyyyyMMddHHmmss', '0', 0, CHR(13) || CHR(10), '|', '0', 3, '', '', '5', '', 0, 'TBLTRANSACTIONMSG_GTW', '', '', '', '0', '', '01GWINC', '1');
INSERT INTO TBLFILES_DEFINE_DETAIL (FILEID, FIELDID, FIELDCODE, FIELDNAME, DATATYPE, FIELDLENGTH, VALUEPOS, VALUELENGTH, PADSIDE, PADSTRING, DEFAULTVALUE, CHECKNULL)
SELECT F.FILEID, D.FIELDID, D.FIELDCODE, D.FIELDNAME, 'AN', D.FIELDLENGTH, 0, 0, 'R', ' ', '', D.CHECKNULL
FROM TBLFILES_DEFINE F, (
  SELECT 1 FIELDID, '3' FIELDCODE, 'TRX_TYPE' FIELDNAME, 6 FIELDLENGTH, '1' CHECKNULL FROM DUAL
  UNION ALL SELECT 2, '12', 'TRX_DATE', 8, '1' FROM DUAL
  UNION ALL SELECT 3, '110', 'RELATION_NO', 40, '1' FROM DUAL
  UNION ALL SELECT 4, '21', 'O_CI_CODE', 12, '1' FROM DUAL
  UNION ALL SELECT 5, '22', 'R_CI_CODE', 12, '1' FROM DUAL
  UNION ALL SELECT 6, '7', 'O_INDIRECT_CODE', 12, '1' FROM DUAL
  UNION ALL SELECT 7, '19', 'R_INDIRECT_CODE', 12, '1' FROM DUAL
  UNION ALL SELECT 8, '26', 'CURRENCY', 3, '1' FROM DUAL
  UNION ALL SELECT 9, '27', 'AMOUNT', 22, '1' FROM DUAL
  UNION ALL SELECT 10, '28', 'SD_NAME', 70, '0' FROM DUAL
  UNION ALL SELECT 11, '29', 'SD_ADDR', 100, '0' FROM DUAL
  UNION ALL SELECT 12, '30', 'SD_ACCNT', 25, '0' FROM DUAL
  UNION ALL SELECT 13, '31', 'RV_NAME', 70, '0' FROM DUAL
  UNION ALL SELECT 14, '32', 'RV_ADDR', 100, '0' FROM DUAL
  UNION ALL SELECT 15, '33', 'RV_ACCNT', 25, '0' FROM DUAL
  UNION ALL SELECT 16, '34', 'CONTENT', 210, '0' FROM DUAL
  UNION ALL SELECT 17, '36', 'OPERT1', 2, '0' FROM DUAL
  UNION ALL SELECT 18, '37', 'OPERT2', 3, '0' FROM DUAL) D;
INSERT INTO TBLFILES_DEFINE_DETAIL (FILEID, FIELDID, FIELDCODE, FIELDNAME, DATATYPE, FIELDLENGTH, VALUEPOS, VALUELENGTH, PADSIDE, PADSTRING, DEFAULTVALUE, CHECKNULL) VALUES
(2, 19, '11', 'SERIAL_NO', 'AN', 8, 0, 0, 'R', ' ', '', '0'),
(2, 20, '6', 'SD_TIME', 'AN', 14, 0, 0, 'R', ' ', '', '0'),
(2, 21, '10', 'RESPONSE_CODE', 'AN', 4, 0, 0, 'R', ' ', '', '0');
-- The actions that the pages write through clsCommon.fcnAudit and Audit.aspx filters on.
INSERT INTO TBLACTION_LIST (ID, NAME_V, NAME_E) VALUES
(1, 'Nhap', 'Input'), (2, 'Sua', 'Edit'), (3, 'Xac nhan', 'Check'), (4, 'Duyet', 'Approve'), (5, 'Xoa', 'Delete'),
(6, 'Tra lai', 'Return'), (7, 'Tu choi', 'Reject'), (9, 'Tra cuu', 'Inquiry'), (10, 'Duyet lenh den', 'Approve incoming'),
(11, 'Chuyen doi sang gia tri cao', 'Convert to high value'), (16, 'Kiem soat vien xoa', 'Deleted by approver');
-- The signed content of an order (clsCommon.fcnMakeESIGN_CONTENT): its fields in FIELD_INDEX order,
-- N ones padded with 0 on the left, the others with blanks on the right, sizes as in the order's message.
INSERT INTO TBLESIGN_CONTENT_FORMAT (TRX_TYPE, FIELD_CODE, FIELD_INDEX, FIELD_LEN, FIELD_TYPE, TABLE_NAME)
SELECT S.TRX_TYPE, F.FIELD_CODE, F.FIELD_INDEX, F.FIELD_LEN, F.FIELD_TYPE, 'TBLTRANSACTIONMSG_ORG'
FROM TBLSERVICE_LIST S, (
  SELECT 'TRX_DATE' FIELD_CODE, 1 FIELD_INDEX, 8 FIELD_LEN, 'AN' FIELD_TYPE FROM DUAL
  UNION ALL SELECT 'SERIAL_NO', 2, 8, 'AN' FROM DUAL
  UNION ALL SELECT 'O_CI_ID', 3, 8, 'N' FROM DUAL
  UNION ALL SELECT 'R_CI_ID', 4, 8, 'N' FROM DUAL
  UNION ALL SELECT 'CURRENCY', 5, 3, 'AN' FROM DUAL
  UNION ALL SELECT 'AMOUNT', 6, 22, 'N' FROM DUAL
  UNION ALL SELECT 'SD_ACCNT', 7, 25, 'AN' FROM DUAL
  UNION ALL SELECT 'RV_ACCNT', 8, 25, 'AN' FROM DUAL) F
WHERE S.SERV_CODE IN ('LF', 'HF', 'PA', 'HP');
-- The gateway program's backup kinds (frmBackup lists the codes starting with 9; the two
-- characters after the first two name the file, and 97AUDIT goes with every backup; 4User becomes
-- 98User only for the banks frmBackup names) and the tables each saves: KEY_LIST the columns a
-- restore matches an existing row on, IS_MSG_KEY what a new row gets (1 a new MSG_KEY, 0 a new ID,
-- 2 its own key columns).
INSERT INTO TBLBACKUP_DEFINE (BACKUP_DEF_CODE, NAME_V, NAME_E) VALUES
('90TRXOUT', 'Du lieu giao dich di', 'Outgoing transactions'),
('91TRXIN', 'Du lieu giao dich den', 'Incoming transactions'),
('92MRCD', 'Du lieu tra soat, hoan chuyen, huy, tra loi', 'Letters, fund returns, cancels and replies'),
('93CCIOUT', 'Du lieu doi chieu giao dich di cua chi nhanh', 'Branch outgoing compare data'),
('94CCIIN', 'Du lieu doi chieu giao dich den cua chi nhanh', 'Branch incoming compare data'),
('95CHOOUT', 'Du lieu doi chieu giao dich di cua hoi so', 'Head office outgoing compare data'),
('96CHOIN', 'Du lieu doi chieu giao dich den cua hoi so', 'Head office incoming compare data'),
('97AUDIT', 'Du lieu thao tac chuong trinh', 'Program audit data'),
('4User', 'Du lieu quan tri nguoi su dung', 'User administration data');
INSERT INTO TBLBACKUP_DEFINE_DETAIL (BACKUP_DEF_CODE, TABLE_NAME, DATE_FIELD, IS_MSG_KEY, KEY_LIST) VALUES
('90TRXOUT', 'TBLTRANSACTIONMSG_ORG', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('91TRXIN', 'TBLTRANSACTIONMSG_ORG', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('92MRCD', 'TBLCANCEL_TRX', 'TRX_DATE', '1', 'TRX_DATE,SERIAL_NO'),
('92MRCD', 'TBLPRE_AUTH_DEBITX', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('92MRCD', 'TBLLETTER_MSG', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('92MRCD', 'TBLLETTER_MSGX', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('92MRCD', 'TBLFUND_RETURN', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('92MRCD', 'TBLFUND_RETURNX', 'TRX_DATE', '1', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('93CCIOUT', 'TBLHV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('93CCIOUT', 'TBLLV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('93CCIOUT', 'TBLHV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,SD_RV'),
('93CCIOUT', 'TBLLV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,SD_RV'),
('94CCIIN', 'TBLHV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('94CCIIN', 'TBLLV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('94CCIIN', 'TBLHV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,SD_RV'),
('94CCIIN', 'TBLLV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,SD_RV'),
('95CHOOUT', 'TBLHHV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('95CHOOUT', 'TBLHLV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('95CHOOUT', 'TBLHHV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,CI_ID,SD_RV'),
('95CHOOUT', 'TBLHLV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,CI_ID,SD_RV'),
('96CHOIN', 'TBLHHV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('96CHOIN', 'TBLHLV_COMPARE', 'TRX_DATE', '2', 'TRX_DATE,O_CI_ID,SERIAL_NO'),
('96CHOIN', 'TBLHHV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,CI_ID,SD_RV'),
('96CHOIN', 'TBLHLV_COMPARE_COLLECT', 'TRX_DATE', '2', 'TRX_DATE,TRX_TYPE,CI_ID,SD_RV'),
('97AUDIT', 'TBLTRANSACTIONMSG_AUDIT', 'TRX_DATE', '0', 'ID'),
('4User', 'TBLUSER', NULL, '2', 'USER_ID'),
('4User', 'TBLGROUP', NULL, '2', 'GROUP_ID'),
('4User', 'TBLUSER_GROUP', NULL, '2', 'USER_ID,GROUP_ID'),
('4User', 'TBLGROUP_RIGHT', NULL, '2', 'RIGHT_ID,GROUP_ID'),
('4User', 'TBLMENU_GROUP', NULL, '2', 'MENU_ID,GROUP_ID'),
('4User', 'TBLUSER_LOG', 'ACTION_TIME', '0', 'ID');
