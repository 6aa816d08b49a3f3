Option Strict Off
Option Explicit On
''' <summary>
''' Tham số của module quản lý file transfer
''' </summary>
Public Class clsFt_Defines

    ''' <summary>
    ''' Độ dài trường msg type mặc định =4
    ''' </summary>
    Public MSG_TYPE_LEN
    ''' <summary>
    ''' kieu dau noi
    ''' </summary>
    Public CONNECTION_TYPE_LEN
    ''' <summary>
    ''' path cua he thong luu tren file server
    ''' </summary>
    Public SYSTEM_PATH_LEN
    ''' <summary>
    ''' kieu gui nhan S-Sent R-Receive
    ''' </summary>
    Public SR_TYPE_LEN
    ''' <summary>
    ''' trang thai gui nhan (01-Dang gui; 02-Success...)
    ''' </summary>
    Public SR_STATUS_LEN
    ''' <summary>
    ''' trang thai xu ly (00- Chua xu ly, 01-Cho xu ly; 02-Success, 03-Failure
    ''' </summary>
    Public PR_STATUS_LEN

    '-------------- Phuong thuc ket noi ------------
    ''' <summary>
    ''' Kieu ket noi LAN
    ''' </summary>
    Public CONNECTION_TYPE_LAN
    ''' <summary>
    ''' Kieu ket noi ADSL
    ''' </summary>
    Public CONNECTION_TYPE_ADSL
    ''' <summary>
    ''' Kieu ket noi DialUp
    ''' </summary>
    Public CONNECTION_TYPE_DIALUP
    ''' <summary>
    ''' Toc do ket noi 10485760B/s của LAN
    ''' </summary>
    Public CONNECTION_SPEED_LAN As String

    ''' <summary>
    ''' Toc do ket noi 1048576B/s của ADSL
    ''' </summary>
    Public CONNECTION_SPEED_ADSL As String

    ''' <summary>
    ''' Toc do ket noi 524288B/s của DIALUP
    ''' </summary>
    Public CONNECTION_SPEED_DIALUP As String

    '------- cac tham so trong bang tt_constant-------
    ''' <summary>
    ''' Tham so FT_SND_ALLOW (0 - Khong phep gui; 1- Phep gui)
    ''' </summary>
    Public FT_SND_ALLOW
    ''' <summary>
    ''' Tham so FT_RCV_ALLOW (0 - Khong phep nhan; 1 - Cho phep
    ''' </summary>
    Public FT_RCV_ALLOW
    ''' <summary>
    ''' Tham so FT_SND_BLOCK (1- Block voi truyen nhan/0 - Khong Block)
    ''' </summary>
    Public FT_SND_BLOCK
    ''' <summary>
    ''' Tham so FT_RCV_BLOCK (1- Block voi truyen nhan/0 - Khong Block)
    ''' </summary>
    Public FT_RCV_BLOCK
    ''' <summary>
    ''' So file toi da gui
    ''' </summary>
    Public FT_MAX_FILE_SND
    ''' <summary>
    ''' So ban ghi toi da tren bang FT_REQUEST
    ''' </summary>
    Public FT_MAX_ROW_ACCESS
    ''' <summary>
    ''' Ma hang/ngan hang
    ''' </summary>
    Public SYSTEM_ID
    ''' <summary>
    ''' Period time
    ''' </summary>
    Public FT_MANFT_PERIOD
    ''' <summary>
    ''' Path cua he thong
    ''' </summary>
    Public SYSTEM_PATH
    ''' <summary>
    ''' Kieu ket noi
    ''' </summary>
    Public FT_CONNECTION_TYPE
    ''' <summary>
    ''' Gia tri phan tram toc do truyen/nhan
    ''' </summary>
    Public FT_PERCENT

    ''' <summary>
    ''' Gia tri so file toi da nhan tu cac ngan hang
    ''' </summary>
    ''' <history>
    '''     08/05/2009: Them de xu ly truong hop nhan file chay
    ''' </history>
    Public FT_MAX_RCV_NO
    '''Gia tri S kieu gui trong bang FT_SENTREC
    Public SR_TYPE_S
    '''Gia tri R kieu nhan trong bang FT_SENTREC
    Public SR_TYPE_R
    '''Gia tri 01 trang thai dang gui trong bang FT_SENTREC
    Public SR_STATUS_SENDING
    '''Gia tri 02 trang thai sai ham kiem tra phep gui
    Public SR_STATUS_SND_ALLOW_ERR
    '''Gia tri 03 trang thai Gui/ nhan thanh cong
    Public SR_STATUS_SUCCESS

    '''Gia tri 04 trang thai truyen file that bai
    Public SR_STATUS_SEND_FAIL
    '''Gia tri 05 trang thai loi truyen file < 64KB
    Public SR_STATUS_READ_ERR
    '''Gia tri 06 trang thai loi connect
    Public SR_STATUS_CONNECT_ERR
    '''Gia tri 07 trang thai loi gui file
    Public SR_STATUS_SND_ERR
    '''Gia tri 08 trang thai loi disconnect
    Public SR_STATUS_DISCONNECT_ERR
    '''Gia tri 09 trang thai TH nhan file chay
    Public SR_STATUS_FILE_NEW
    '''Gia tri 10 trang thai loi toan ven file
    Public SR_STATUS_INTEGRITY_ERR
    '''Gia tri 11 trang thai loi nhan
    Public SR_STATUS_RCV_ERR
    '''Gia tri 12 trang thai loi truy cap SQL
    Public SR_STATUS_SQL_ERR
    '''Gia tri 13 trang thai loi xoa file loi
    Public SR_STATUS_FILE_REMOVE_ERR
    '''Gia tri 14 trang thai loi dong file nhan duoc
    Public SR_STATUS_FILE_CLOSE_ERR
    '''Gia tri 15 trang thai loi KT phep nhan
    Public SR_STATUS_RCV_ALLOW_ERR
    '''Gia tri 16 trang thai xu ly lai thanh cong
    Public SR_STATUS_AGAIN_SUCCESS
    '''Gia tri 17 trang thai xu ly lai that bai
    Public SR_STATUS_AGAIN_FAIL
    '''Gia tri 18 truong hop vuot qua so lan nhan cho phep
    Public SR_STATUS_MAX_RCV_NO_ERR
    '''Gia tri 19 Truong hop ket noi gui thong bao voi CI that bai
    Public SR_STATUS_CONNECT_SND_ERR
    '''Gia tri 20 Truong hop loi tin dien
    Public SR_STATUS_MSG_ERR
    '''Gia tri 21 Truong hop loi ten file
    Public SR_STATUS_FILE_NAME_ERR
    '''Gia tri 22 Truong hop yeu cau khong backup file
    Public SR_STATUS_BACKUP_ERR
    '''Gia tri 23 Truong hop loi mo file
    Public SR_STATUS_OPEN_ERR
    '''Gia tri 24 Truong hop loi khac
    Public SR_STATUS_OTHER_ERR

    '''Gia tri 25 Truong hop truyen file khong co file
    Public SR_STATUS_NO_FILE
    '''Gia tri 26 Truong hop truyen file qua so lan cho phep
    Public SR_STATUS_MAX_SND_NO_ERR

    '''Gia tri 40 Truong hop khong du dung luong trong
    Public CI_STATUS_FREESPACE_ERR
    '''Gia tri 41 Truong hop loi tham so truyen vao
    Public CI_STATUS_INPUT_PARAMETER_ERR
    '''Gia tri 42 Truong hop loi khi khoi dong bien mac pelroro
    Public CI_STATUS_INIT_DEFINE_ERR
    '''Gia tri 43 Lay toc do lon nhat cua cac thiet bi truyen thong loi
    Public CI_STATUS_GET_MAX_SPEED_ERR
    '''Gia tri 44 Truong hop loi khi lay kich thuoc moi hanh truyen(block_size)
    Public CI_STATUS_GET_BLOCKSIZE_FROM_SERVER_ERR

    '''Gia tri 45 Truong hop tao goi tin Connect bi loi
    Public CI_STATUS_MAKE_MESSAGE_FOR_CONNECT_ERR
    '''Gia tri 46 Truong hop loi khi ket noi gui goi tin Connect toi CI
    Public CI_STATUS_CONNECT_ERR
    '''Gia tri 47 Truong hop loi khi nhan goi tin phan hoi
    Public CI_STATUS_RECEIVE_MESSAGE_ERR

    '''Gia tri 48 Truong hop sai co TPEV_SVCSUCC
    Public CI_STATUS_FLAG_IS_SVCSUCC_ERR

    '''Gia tri 49 Truong hop loi khi doc du lieu file tren server
    Public CI_STATUS_GET_DATA_FILE_ERR
    '''Gia tri 50 Truong hop loi toan ven du lieu file
    Public CI_STATUS_FILE_INTEGRITY_ERR

    '''Gia tri 51 Truong hop loi khi gui thong bao ket qua nhan file
    Public CI_STATUS_SEND_MESSAGE_FEED_BACK_ERR
    '''Gia tri 52 Truong hop loi khi xoa file tren server
    Public CI_STATUS_DELETE_FILE_ERR
    '''Gia tri 53 Truong hop loi disconnect
    Public CI_STATUS_DISCONNECT_ERR
    '''Gia tri 54 Truong hop block_size khong chuyen tu dang string sang dang long thanh cong
    Public CI_STATUS_CONVERT_BLOCKSIZE_TO_STRING_ERR
    '''Gia tri 55 from CI server : Server tu choi cuoc hoi thoai, khong hop le, gioi han phien ket noi
    Public CI_STATUS_SERVER_DISCONNECT_CONVERSTATION  '2009-08-18
    '-------------- Message TYPE------------
    ''' <summary>
    ''' Message Request For file
    ''' </summary>
    Public MSG_TYPE_RQ_FILE_LST
    ''' <summary>
    ''' Message File List
    ''' </summary>
    Public MSG_TYPE_FILE_LST
    ''' <summary>
    ''' Message Request For one File
    ''' </summary>
    Public MSG_TYPE_RQ_FILE
    ''' <summary>
    ''' Message Connect
    ''' </summary>
    Public MSG_TYPE_CONNECT
    ''' <summary>
    ''' Message Connect Reply
    ''' </summary>
    Public MSG_TYPE_CONNECT_REPLY
    ''' <summary>
    ''' Message DATA
    ''' </summary>
    Public MSG_TYPE_DATA
    ''' <summary>
    ''' Message End Of File
    ''' </summary>
    Public MSG_TYPE_END_OF_FILE
    ''' <summary>
    ''' Finish message, code 0660.
    ''' </summary>
    Public MSG_TYPE_FINISH
    ''' <summary>
    ''' Message RQ_VERSION
    ''' </summary>
    Public MSG_TYPE_RQ_VERSION

    ''' <summary>
    ''' Holds "02", the same code as SR_STATUS_SND_ALLOW_ERR, so a status value alone cannot tell a
    ''' received file from a send-permission error.
    ''' </summary>
    Public SR_STATUS_RCV_SUCCESS 'Hien truong hop nhan file chay voi Status 02 trong bang TT_SENTREC
    ''' <summary>
    ''' Holds "16", the same code as SR_STATUS_AGAIN_SUCCESS; change the two together or the code
    ''' gets two meanings.
    ''' </summary>
    Public SR_STATUS_RCV_AGAIN_SUCCESS		'Hien truong hop nhan file chay thanh cong voi Status 16
    ''' <summary>
    ''' Holds "17", the same code as SR_STATUS_AGAIN_FAIL; change the two together or the code gets
    ''' two meanings.
    ''' </summary>
    Public SR_STATUS_RCV_AGAIN_FAIL			'Hien truong hop nhan file chay that bai voi Status 17

    ''' <summary>
    ''' Every field is set here rather than at its declaration, so each New builds its own copy of
    ''' all values. Untyped fields are Object under Option Strict Off and keep the type assigned
    ''' here: Integer for lengths and connection types, String for everything else.
    ''' </summary>
    Public Sub New()
        ' Four characters, matching the four-digit message type codes 0600 to 0670 set below.
        MSG_TYPE_LEN = 4
        ' One character holds the connection type values 1 to 3.
        CONNECTION_TYPE_LEN = 1
        SYSTEM_PATH_LEN = 20
        SR_TYPE_LEN = 1
        ' Two characters fit the zero-padded codes "01" to "55" set below. The codes are strings
        ' so the leading zero survives; as numbers, "01" would become 1.
        SR_STATUS_LEN = 2
        PR_STATUS_LEN = 2
        ' Connection types are Integer values, unlike the string status and message codes that
        ' follow.
        CONNECTION_TYPE_LAN = 1
        CONNECTION_TYPE_ADSL = 2
        CONNECTION_TYPE_DIALUP = 3
        ' Speeds are in bytes per second and kept as strings. LAN 10485760 = 10 × 1048576 (10
        ' MiB/s), ADSL 1048576 = 1 MiB/s, dial-up 524288 = 512 KiB/s. ADSL is a tenth of LAN, and
        ' dial-up is half of ADSL.
        CONNECTION_SPEED_LAN = "10485760"
        CONNECTION_SPEED_ADSL = "1048576"
        CONNECTION_SPEED_DIALUP = "524288"
        ' These values are key names in the tt_constant table, not the settings themselves. Each
        ' string equals its field name, so renaming a key in the table means changing the string
        ' here as well.
        FT_SND_ALLOW = "FT_SND_ALLOW"
        FT_RCV_ALLOW = "FT_RCV_ALLOW"
        FT_SND_BLOCK = "FT_SND_BLOCK"
        FT_RCV_BLOCK = "FT_RCV_BLOCK"
        FT_MAX_FILE_SND = "FT_MAX_FILE_SND"
        FT_MAX_ROW_ACCESS = "FT_MAX_ROW_ACCESS"
        SYSTEM_ID = "SYSTEM_ID"
        FT_MANFT_PERIOD = "FT_MANFT_PERIOD"
        SYSTEM_PATH = "SYSTEM_PATH"
        FT_CONNECTION_TYPE = "FT_CONNECTION_TYPE"
        FT_PERCENT = "FT_PERCENT"
        FT_MAX_RCV_NO = "FT_MAX_RCV_NO"
        ' Single letters, matching SR_TYPE_LEN = 1.
        SR_TYPE_S = "S"
        SR_TYPE_R = "R"
        ' Send/receive status codes 01 to 26 for FT_SENTREC; all of them are two characters, to
        ' fit SR_STATUS_LEN.
        SR_STATUS_SENDING = "01"
        SR_STATUS_SND_ALLOW_ERR = "02"
        SR_STATUS_SUCCESS = "03"
        SR_STATUS_SEND_FAIL = "04"
        SR_STATUS_READ_ERR = "05"
        SR_STATUS_CONNECT_ERR = "06"
        SR_STATUS_SND_ERR = "07"
        SR_STATUS_DISCONNECT_ERR = "08"
        SR_STATUS_FILE_NEW = "09"
        SR_STATUS_INTEGRITY_ERR = "10"
        SR_STATUS_RCV_ERR = "11"
        SR_STATUS_SQL_ERR = "12"
        SR_STATUS_FILE_REMOVE_ERR = "13"
        SR_STATUS_FILE_CLOSE_ERR = "14"
        SR_STATUS_RCV_ALLOW_ERR = "15"
        SR_STATUS_AGAIN_SUCCESS = "16"
        SR_STATUS_AGAIN_FAIL = "17"
        SR_STATUS_MAX_RCV_NO_ERR = "18"
        SR_STATUS_CONNECT_SND_ERR = "19"
        SR_STATUS_MSG_ERR = "20"
        SR_STATUS_FILE_NAME_ERR = "21"
        SR_STATUS_BACKUP_ERR = "22"
        SR_STATUS_OPEN_ERR = "23"
        SR_STATUS_OTHER_ERR = "24"
        SR_STATUS_NO_FILE = "25"
        SR_STATUS_MAX_SND_NO_ERR = "26"
        ' CI codes start at 40, and the send/receive codes end at 26, so no CI code equals a
        ' send/receive code.
        CI_STATUS_FREESPACE_ERR = "40"
        CI_STATUS_INPUT_PARAMETER_ERR = "41"
        CI_STATUS_INIT_DEFINE_ERR = "42"
        CI_STATUS_GET_MAX_SPEED_ERR = "43"
        CI_STATUS_GET_BLOCKSIZE_FROM_SERVER_ERR = "44"
        CI_STATUS_MAKE_MESSAGE_FOR_CONNECT_ERR = "45"
        CI_STATUS_CONNECT_ERR = "46"
        CI_STATUS_RECEIVE_MESSAGE_ERR = "47"
        CI_STATUS_FLAG_IS_SVCSUCC_ERR = "48"
        CI_STATUS_GET_DATA_FILE_ERR = "49"
        CI_STATUS_FILE_INTEGRITY_ERR = "50"
        CI_STATUS_SEND_MESSAGE_FEED_BACK_ERR = "51"
        CI_STATUS_DELETE_FILE_ERR = "52"
        CI_STATUS_DISCONNECT_ERR = "53"
        CI_STATUS_CONVERT_BLOCKSIZE_TO_STRING_ERR = "54"
        CI_STATUS_SERVER_DISCONNECT_CONVERSTATION = "55"
        ' Message types are four-digit strings stepping by ten from 0600 to 0670. Only the connect
        ' reply 0631 breaks the step, sitting next to connect 0630.
        MSG_TYPE_RQ_FILE_LST = "0600"
        MSG_TYPE_FILE_LST = "0610"
        MSG_TYPE_RQ_FILE = "0620"
        MSG_TYPE_CONNECT = "0630"
        MSG_TYPE_CONNECT_REPLY = "0631"
        MSG_TYPE_DATA = "0640"
        MSG_TYPE_END_OF_FILE = "0650"
        MSG_TYPE_FINISH = "0660"
        MSG_TYPE_RQ_VERSION = "0670"
        SR_STATUS_RCV_SUCCESS = "02"
        SR_STATUS_RCV_AGAIN_SUCCESS = "16"
        SR_STATUS_RCV_AGAIN_FAIL = "17"
    End Sub
End Class
''' <summary>
''' Mo ta class log cac loi cua module SQL
''' </summary>
Public Class cls_Ft_Defines_Log_Err

    ''' <summary>
    ''' Loi phat sinh trong qua trinh thêm khoang trong
    ''' </summary>
    Public ADD_SPACE_ERR_LOG
    ''' <summary>
    ''' Loi phat sinh trong qua trinh validation input
    ''' </summary>
    Public VALIDATION_DATA_INPUT_ERR_LOG
    ''' <summary>
    ''' Loi phat sinh trong qua trinh khong du khoang trong tren dia de ghi file
    ''' </summary>
    Public SAPCE_DISK_ERR_LOG
    ''' <summary>
    ''' Loi phat sinh khi hash file
    ''' </summary>
    Public HASH_FILE_ERR_LOG
    ''' <summary>
    ''' OBJUIDATA khong co du lieu
    ''' </summary>
    Public DATA_EMPTY_ERR_LOG
    ''' <summary>
    ''' RPC khong co file de gui
    ''' </summary>
    Public RPC_NO_FILE_ERR_LOG
    ''' <summary>
    ''' loi nhan du lieu danh sach file
    ''' </summary>
    Public RECEIVE_FILE_LIST_ERR_LOG
    ''' <summary>
    ''' Do dai cua du lieu nhan ve khong la boi cua message length
    ''' </summary>
    Public DATA_RECEIVE_LENGTH_NO_MULTI_MESSAGE_LENGTH_ERR_LOG
    ''' <summary>
    ''' loi khi chuyen tu objUIData sang datatable
    ''' </summary>
    Public OBJUIDARA_INTO_DATATABLE_NOT_SUCCESS_ERR_LOG
    ''' <summary>
    ''' do dai cua du lieu truyen vao khong dung voi do dai cua CTR
    ''' </summary>
    Public ROUTINGCODE_LENGTH_ERR_LOG
    Public ERRORCODE_LENGTH_ERR_LOG
    Public OPTIONRECEIVEFILELIST_LENGTH_ERR_LOG
    Public SYSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG
    Public MSGSTSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG
    Public BANKID_LENGTH_GREATE_PERMIT_LENGTH_LOG
    Public FUNCTION_CALL_SERVICE_RF_SLA_0201001_NOT_SUCESS_LOG
    Public OBJUIDATA_INTO_DATATABLE_ERR_LOG
    Public GET_DATA_FILE_LIST_ERR_LOG
    Public OPTIONRECEIVEFILE_LENGTH_ERR_LOG
    Public SENDER_LENGTH_GREATE_PERMIT_LENGTH_LOG
    Public FILENAME_LENGTH_GREATE_PERMIT_LENGTH_LOG
    Public BLOCKSIZE_GREATE_PERMIT_LENGTH_LOG
    ''' <summary>
    ''' Each of these four texts names its conversation event (TPEV_SVCSUCC, TPEV_SVCFAIL,
    ''' TPEV_SVCERR, TPEV_DISCONIMM), so the log line shows which event ended the conversation.
    ''' </summary>
    Public CONVERSATION_ERR_SERVER_ERR_TPEV_SVCSUCC_LOG
    Public CONVERSATION_ERR_TPEV_SVCFAIL_LOG
    Public CONVERSATION_ERR_TPEV_SVCERR_LOG
    Public CONVERSATION_ERR_TPEV_DISCONIMM_LOG
    Public PROGRAM_ERR_RECEIVE_DATA_LOG
    Public WRITE_FILE_ERR_LOG
    Public DELETE_FILE_INTEGRITY_ERR_LOG
    Public FILE_WITH_PATH_LOG
    Public FILE_NOT_EXIST_ERR_LOG
    Public CREATE_CLASS_ERR_LOG
    Public RECEIVE_NOT_ENOUGH_FREESPACE
    Public GET_MAX_SPEED_ERR_LOG
    Public CONVERT_BLOCK_SIZE_INTO_STRING_ERR_LOG '2009-08-19
    Public CREATE_OBJUIDATA_ERR
    Public NO_INIT_TRANSEFER_SERVICE_ERR_LOG
    Public CI_RECEIVE_SING_NOT_SUCESS_ERR_LOG
    Public RECEIVE_FLAG_ERR_LOG
    Public GET_SING_DISCONNECT_CONVERSTATION_ERR_LOG
    Public NOT_PERMIT_TRANFER_ERR_LOG
    Public OPEN_FILE_SERVER_ERR_LOG
    Public RECEIVE_SENT_ERR_LOG
    Public LINE_DISCONNECT_ERR_LOG

    ''' <summary>
    ''' This field and RECEIVE_FILE_NOT_SUCESS_ERR_LOG are the only ones typed As String; the rest
    ''' are Object holding strings.
    ''' </summary>
    Public SQL_ERR_LOG As String

    Public MEAAGSE_ERR_LOG
    Public FILE_NAME_ERR_LOG
    Public OPEN_FILE_ERR_LOG
    Public OTHER_ERR_LOG

    Public NO_FILE_SEND_CI_ERR_LOG 'Khong co file truyen cho CI
    Public FILE_SENT_GREATE_TIMES_PERMIT_ERR_LOG 'File qua so lan truyen
    'Biến chung dùng cho các hàm nhận file
    Public RECEIVE_NOT_SUCESS_LOG
    Public FILE_RECEIVE_INTEGRITY_ERR_LOG
    Public SENT_FEDD_BACK_FROM_CI_ERR_LOG
    Public HAVE_ERR_IN_TRY_CATCH_LOG
    Public DELETE_FILE_NOT_SUCESS_ERR_LOG
    Public DISCONNECT_ERR_LOG

    Public RECEIVE_FILE_NOT_SUCESS_ERR_LOG As String 'Cú pháp như sau: TenHam: " & ErrorCode.

    Public FILE_PATH_NOT_EXIT

    ''' <summary>
    ''' Several texts end in a space or in "la " because a code, path or reason is concatenated
    ''' after them. Keep those trailing characters when editing a text.
    ''' </summary>
    Public Sub New()
        ADD_SPACE_ERR_LOG = "Phat sinh loi trong qua trinh AddSpace"
        VALIDATION_DATA_INPUT_ERR_LOG = "Phat sinh loi trong qua trinh Validation input"
        SAPCE_DISK_ERR_LOG = "Khong du khoang trong tren dia de luu file"
        HASH_FILE_ERR_LOG = "co phat sinh loi trong qua trinh hash file voi thuat toan SHA1 "
        DATA_EMPTY_ERR_LOG = "Data khong co du lieu"
        RPC_NO_FILE_ERR_LOG = "RPC khong co file truyen ve"
        RECEIVE_FILE_LIST_ERR_LOG = "Loi khi nhan danh sach file"
        DATA_RECEIVE_LENGTH_NO_MULTI_MESSAGE_LENGTH_ERR_LOG = "Do dai du lieu nhan duoc khong la boi cua message length"
        ' The text ends in "ma loi la ", so the error code can be appended directly.
        OBJUIDARA_INTO_DATATABLE_NOT_SUCCESS_ERR_LOG = "chuyen tu OBJUIDATA sang datatable khong thanh cong ma loi la "
        ROUTINGCODE_LENGTH_ERR_LOG = "Độ dài RoutingCode sai"
        ERRORCODE_LENGTH_ERR_LOG = "Độ dài strErrorCode sai"
        OPTIONRECEIVEFILELIST_LENGTH_ERR_LOG = "Độ dài strOptionReceiveFileList sai"
        SYSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG = "Độ dài trường SysType không hợp lệ"
        MSGSTSTYPE_LENGTH_GREATE_PERMIT_LENGTH_LOG = "Độ dài trường MsgSysType không hợp lệ"
        BANKID_LENGTH_GREATE_PERMIT_LENGTH_LOG = "Độ dài trường BankId không hợp lệ"
        FUNCTION_CALL_SERVICE_RF_SLA_0201001_NOT_SUCESS_LOG = "ham call service RF_SLA_0201001 khong thanh cong"
        OBJUIDATA_INTO_DATATABLE_ERR_LOG = "Chuyen du lieu tu objUIData sang datatable loi"
        GET_DATA_FILE_LIST_ERR_LOG = "Lấy danh sách File có thể nhận bị lỗi"
        OPTIONRECEIVEFILE_LENGTH_ERR_LOG = "Sai độ dài strOptionReceiveFile "
        SENDER_LENGTH_GREATE_PERMIT_LENGTH_LOG = "do dai truong Sender lon hon do lon cho phep"
        FILENAME_LENGTH_GREATE_PERMIT_LENGTH_LOG = "do dai truong filename lon hon do lon cho phep"
        BLOCKSIZE_GREATE_PERMIT_LENGTH_LOG = "do dai truong strBlockSize lon hon do lon cho phep"
        CONVERSATION_ERR_SERVER_ERR_TPEV_SVCSUCC_LOG = "conversation that bai, server bi loi (TPEV_SVCSUCC)"
        CONVERSATION_ERR_TPEV_SVCFAIL_LOG = "conversation that bai (TPEV_SVCFAIL) Khong doc du lieu tren File Server"
        CONVERSATION_ERR_TPEV_SVCERR_LOG = "conversation that bai, server bi loi (TPEV_SVCERR)"
        CONVERSATION_ERR_TPEV_DISCONIMM_LOG = "conversation that bai, server bi loi (TPEV_DISCONIMM)"
        PROGRAM_ERR_RECEIVE_DATA_LOG = "Chuong trinh gap loi khi nhan du lieu"
        WRITE_FILE_ERR_LOG = "loi ghi vao file"
        DELETE_FILE_INTEGRITY_ERR_LOG = "xoa file da tao vi co loi khong toan ven file "
        ' The text ends in a space so a path can follow directly. The next text has no leading
        ' space, so any separator before it must come from the caller.
        FILE_WITH_PATH_LOG = "file voi duong dan "
        FILE_NOT_EXIST_ERR_LOG = "khong ton tai"
        CREATE_CLASS_ERR_LOG = "tao cac class phuc vu ham gap loi"
        RECEIVE_NOT_ENOUGH_FREESPACE = "ben nhan khong du dung luong trong de nhan"
        GET_MAX_SPEED_ERR_LOG = "Lay toc do lon nhat cua cac thiet bi truyen thong khong thanh cong"
        CONVERT_BLOCK_SIZE_INTO_STRING_ERR_LOG = "Loi chuyen block_size_value tu dang string sang dang long "
        CREATE_OBJUIDATA_ERR = "Loi tao objuidata de connect"
        NO_INIT_TRANSEFER_SERVICE_ERR_LOG = "Chua khoi dong dich vu truyen file"
        CI_RECEIVE_SING_NOT_SUCESS_ERR_LOG = "CI nhan thong tin tra ve khong thanh cong"
        RECEIVE_FLAG_ERR_LOG = "co nhan duoc la SVCSUCC khong dung voi luong truyen nhan"
        GET_SING_DISCONNECT_CONVERSTATION_ERR_LOG = "nhan duoc tin hieu ket thuc converstation loi la "
        NOT_PERMIT_TRANFER_ERR_LOG = "loi khong duoc phep truyen"
        OPEN_FILE_SERVER_ERR_LOG = "Loi khong doc duoc file tren server"
        RECEIVE_SENT_ERR_LOG = "loi trong qua trinh truyen du lieu"
        LINE_DISCONNECT_ERR_LOG = "Lỗi đường truyền bị ngắt"
        SQL_ERR_LOG = "Loi SQL"
        MEAAGSE_ERR_LOG = "Lỗi tin điện"
        FILE_NAME_ERR_LOG = "Loi ten file"
        OPEN_FILE_ERR_LOG = "Loi khong mo duoc file"
        OTHER_ERR_LOG = "Loi Khac"
        NO_FILE_SEND_CI_ERR_LOG = "Khong co file truyen cho CI"
        FILE_SENT_GREATE_TIMES_PERMIT_ERR_LOG = "file gui qua so lan cho phep"
        RECEIVE_NOT_SUCESS_LOG = "qua trinh nhan du lieu khong thanh cong"
        FILE_RECEIVE_INTEGRITY_ERR_LOG = "file nhan duoc gap loi toan ven du lieu"
        SENT_FEDD_BACK_FROM_CI_ERR_LOG = "viec gui phan hoi tu CI gap loi, tra loi viec hoan tat nhan file"
        HAVE_ERR_IN_TRY_CATCH_LOG = "Lỗi trong quá trình nhận data "
        DELETE_FILE_NOT_SUCESS_ERR_LOG = "xoa file khong thanh cong"
        DISCONNECT_ERR_LOG = "Ngat ket noi khong thanh cong"
        ' The text ends in "ERR_CODE: ", so the error code follows right after the colon and
        ' space.
        RECEIVE_FILE_NOT_SUCESS_ERR_LOG = "Nhan File that bai. ERR_CODE: "
        FILE_PATH_NOT_EXIT = "Thư mục chứa file không tồn tại"
    End Sub
End Class
