-- The rows a start of the programs needs on the CITAD schema (loaded by scripts/db.sh after
-- db/schema.sql): the TBLENV_CONTROL settings the programs read, the code tables, the bank and the
-- central bank, one user with a known password, one group with rights on the menu, one registered
-- PC. Dates are yyyyMMdd text and times yyyyMMddHHmmss text, as the programs write them.
--   user:     admin / citad123   (TBLUSER.PASSWORDS = MD5 of the password as upper-case hex)
--   bank:     CI_ID 1202001, CI_CODE 01202001;  central bank CI_ID 1101014, CI_CODE 01101014
--   PC:       HDD_ID 1, COMPUTER_NAME localhost, HDD_SERIAL CITAD-DEV

INSERT INTO TBLENV_CONTROL (TYPE, VALUE, UNIT, DESCRIPTION, DISPLAY) VALUES
('BANK_ID', '1202001', '', 'Ma so ngan hang', '1'),
('BANK_CODE', '01202001', '', 'Ma ngan hang', '1'),
('SYSTEM_CODE', 'IBPS', '', 'Ma he thong', '1'),
('TAD_ID', '01', '', 'Ma TAD', '1'),
('O_RPC_ID', '01', '', 'Ma RPC', '1'),
('GLOBAL_DATE', '20240102', '', 'Ngay lam viec', '1'),
('CI_VERSION', '1.0.0', '', 'Phien ban', '1'),
('NEW_VERSION', '1.0.0', '', 'Phien ban moi', '0'),
('VERSION_UPDATE_INFO', '', '', 'Thong tin cap nhat', '0'),
('GRID_SIZE', '20', '', 'So dong tren luoi', '1'),
('USE_ESIGN', '0', '', 'Dung chu ky dien tu', '1'),
('ESGNCHK', '0', '', 'Kiem tra chu ky dien tu', '1'),
('IKEY_PROVIDER', '', '', 'Nha cung cap IKEY', '1'),
('IKEY_SERIAL', '', '', 'So IKEY', '0'),
('USE_PALMVEIN', '0', '', 'Dung van tay', '1'),
('USE_GATEWAY', '0', '', 'Dung cong ket noi', '1'),
('APPR_AUTO', '0', '', 'Duyet tu dong', '1'),
('APPR_NUM', '50', '', 'So lenh duyet', '1'),
('AUTO_APP_TIMEOUT', '60', 's', 'Chu ky duyet tu dong', '1'),
('APPROVE_MULTI_TRX', '0', '', 'Duyet nhieu lenh', '1'),
('CONFIRM_MULTI_TRX', '0', '', 'Kiem tra nhieu lenh', '1'),
('REINPUTITEMS', '00000', '', 'Yeu to nhap lai', '1'),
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
INSERT INTO TBLCI_SYSTEM (CI_SYSTEM_ID, CI_SYSTEM_NAME, CI_NAME) VALUES (1, 'CITAD', 'He thong CITAD');
INSERT INTO TBLSERVER_LIST (SERVER_ID, PROVINCE_ID, SERVER_NAME, SERVER_CLASS) VALUES (1, '01', 'RPC Ha Noi', '1');
INSERT INTO TBLCI_LIST (CI_ID, CI_CODE, CI_SYSTEM_ID, SERVER_ID, PROVINCE_ID, USED, CI_TYPE, CI_CLASS, CI_NAME, BRANCH_NAME, ADDRESS, PHONE_NUMBER, DIRECT_TYPE) VALUES
(1202001, '01202001', 1, 1, '01', 'U', '1', '1', 'Ngan hang thu nghiem', 'Hoi so', 'Ha Noi', '', 'D'),
(1101014, '01101014', 1, 1, '01', 'U', '1', '1', 'So giao dich NHNN', 'So giao dich', 'Ha Noi', '', 'D');

INSERT INTO TBLCURRENCY (ID, CURRENCY, NAME_V, NAME_E, COUNTRYNAME_V, COUNTRYNAME_E) VALUES
('VND', 'VND', 'Dong Viet Nam', 'Vietnam Dong', 'Viet Nam', 'Vietnam'),
('USD', 'USD', 'Do la My', 'US Dollar', 'My', 'United States');
INSERT INTO TBLTRX_TYPE (ID, NAME_V, NAME_E, COMMENTS) VALUES
('DEFAULT_ID_GET_VERSION_DATE', 'Ngay phien ban', 'Version date', '20240101');
INSERT INTO TBLCATEGORISE_LIST (ID, NAME_V, NAME_E) VALUES (1, 'Chuyen tien', 'Transfer'), (2, 'Tra soat', 'Letter');
INSERT INTO TBLSTATUS_LIST (ID, NAME_V, NAME_E) VALUES (0, 'Cho xu ly', 'Waiting'), (1, 'Da xu ly', 'Processed');
INSERT INTO TBLFEE (FEE_CODE, FEE_NAME_V, FEE_NAME_E) VALUES ('0', 'Nguoi chuyen tra', 'Sender pays'), ('1', 'Nguoi nhan tra', 'Receiver pays');
INSERT INTO TBLOPERATION1 (OPERT1, NAME) VALUES ('01', 'Chuyen tien');
INSERT INTO TBLOPERATION2 (OPERT2, NAME) VALUES ('001', 'Thanh toan');
INSERT INTO TBLLISTRESPONSECODE (RESPONSE_CODE, DESCRIPTION_V, DESCRIPTION_E, RESEND, AUTO_IQ) VALUES
('0000', 'Thanh cong', 'Success', '0', '0'),
('????', 'Chua co tra loi', 'No response yet', '1', '1');
INSERT INTO TBLSERVICE_LIST (TRX_TYPE, SERV_CODE, NAME_E, NAME_V, TUX_SERV, CAT_ID, TABLE_NAME, PRIORITY) VALUES
('101001', 'LF', 'Low value credit transfer', 'Chuyen tien gia tri thap', 'LF', '1', 'TBLTRANSACTIONMSG_ORG', '1'),
('105001', 'HF', 'High value credit transfer', 'Chuyen tien gia tri cao', 'HF', '1', 'TBLTRANSACTIONMSG_ORG', '1'),
('501001', 'LM', 'Letter', 'Tra soat', 'LM', '2', 'TBLLETTER_MSG', '2');

INSERT INTO TBLACTION (ACTION_ID, NAME_V, NAME_E) VALUES
('NEW', 'Them', 'New'), ('EDIT', 'Sua', 'Edit'), ('DELETE', 'Xoa', 'Delete'), ('VIEW', 'Xem', 'View'),
('SAVE', 'Ghi', 'Save'), ('PRINT', 'In', 'Print'), ('COMPARE', 'Doi chieu', 'Compare');

INSERT INTO TBLUSER (USER_ID, USER_NAME, DESCRIPTION, CHANGE_PASSWORD_AT_NEXT_LOGIN, PERIOD_TIME_CHANGE, LAST_TIME_CHANGE, DATE_OF_BIRTH, IS_LOCKED, PASSWORDS, PASSWORDS1, PASSWORDS2, MALE, MULTI_APP) VALUES
('admin', 'Quan tri', 'Nguoi quan tri', '0', 36500, '20240101000000', '19800101', '0', 'E49FA764D48982186F4D13C3D265C1D4', '', '', '1', '1');
INSERT INTO TBLGROUP (GROUP_ID, GROUP_NAME, DESCRIPTION, DATE_CREATED, IS_LOCKED) VALUES (1, 'QUANTRI', 'Nhom quan tri', '20240101', '0');
INSERT INTO TBLUSER_GROUP (USER_ID, GROUP_ID, USED) VALUES ('admin', 1, '1');
INSERT INTO TBLHDD_SERIAL (HDD_ID, COMPUTER_NAME, HDD_SERIAL, IS_LOCKED) VALUES (1, 'localhost', 'CITAD-DEV', '0');
INSERT INTO TBLGENID (TABLENAME, CURRENTID) VALUES ('TBLHDD_SERIAL', 1), ('TBLGROUP', 1);

-- The menu: top entries (PARENT_ID 0) and pages under Modules/ (PATH); every entry is open to group 1.
INSERT INTO TBLMENU_LIST (MENU_ID, PARENT_ID, MENU_NAME_V, MENU_NAME_E, MENU_TYPE, ACTION_RIGHT, RUN_AT, VISIBLE, PATH, SQ) VALUES
(1, 0, 'He thong', 'System', 0, '', 'S', '1', '', 1),
(2, 0, 'Giao dich', 'Transactions', 0, '', 'S', '1', '', 2),
(3, 0, 'Tra cuu', 'Lookup', 0, '', 'S', '1', '', 3),
(11, 1, 'Nguoi su dung', 'Users', 1, 'NEW|EDIT|DELETE|', 'S', '1', 'TaoNguoiSuDung/UserList.aspx', 11),
(12, 1, 'Nhom nguoi su dung', 'Groups', 1, 'NEW|EDIT|DELETE|', 'S', '1', 'TaoNhomNguoiSuDung/GroupList.aspx', 12),
(13, 1, 'Phan quyen', 'Group rights', 1, 'EDIT|', 'S', '1', 'PhanQuyenChoNhomNguoiSuDung/Group_RIGHT.aspx', 13),
(14, 1, 'May tham gia he thong', 'PCs', 1, 'NEW|EDIT|DELETE|', 'S', '1', 'MayThamGiaHeThong/PCList.aspx', 14),
(15, 1, 'Doi mat khau', 'Change password', 1, 'EDIT|', 'S', '1', 'Login/ChangePass.aspx', 15),
(16, 1, 'Thong tin he thong', 'System settings', 1, 'EDIT|', 'S', '1', 'ThongTinHeThongNganHang/frmEnv_Control_List.aspx', 16),
(27, 1, 'Xu ly dau ngay', 'Start of day', 1, 'EDIT|', 'S', '1', 'XuLyDauNgay/XuLyDauNgay.aspx', 17),
(21, 2, 'Tao lenh chuyen tien', 'New transfer', 1, 'NEW|EDIT|DELETE|SAVE|PRINT|', 'S', '1', 'TaoLenhChuyenTien/frmOrg.aspx', 21),
(22, 2, 'Kiem tra lenh chuyen tien', 'Check transfers', 1, 'EDIT|', 'S', '1', 'KiemTraLenhChuyenTien/frmConf.aspx', 22),
(23, 2, 'Kiem soat lenh chuyen tien', 'Approve transfers', 1, 'EDIT|', 'S', '1', 'KiemSoatLenhChuyenTien/frmApprove.aspx', 23),
(31, 3, 'Tra cuu giao dich', 'Find transactions', 1, 'VIEW|PRINT|', 'S', '1', 'TraCuuDuLieu/frmLookUp_Trx.aspx', 31),
(32, 3, 'Danh sach ngan hang', 'Banks', 1, 'VIEW|', 'S', '1', 'DanhSachNganHang/CIList.aspx', 32),
(51, 3, 'Doi chieu', 'Compare', 1, 'VIEW|PRINT|COMPARE|', 'S', '1', 'DoiChieu/Compare.aspx', 33);
INSERT INTO TBLMENU_GROUP (MENU_ID, GROUP_ID, ACTION_RIGHT, USED)
SELECT MENU_ID, 1, 'NEW|EDIT|DELETE|VIEW|SAVE|PRINT|COMPARE|', '1' FROM TBLMENU_LIST;
INSERT INTO TBLMENU_SERVICE (RIGHT_ID, MENU_ID, TRX_TYPE) VALUES (1, 21, '101001'), (2, 21, '105001'), (3, 21, '501001');
INSERT INTO TBLGROUP_RIGHT (RIGHT_ID, GROUP_ID, USED) VALUES (1, 1, '1'), (2, 1, '1'), (3, 1, '1');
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
