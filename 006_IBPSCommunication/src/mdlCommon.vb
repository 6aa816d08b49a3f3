' Holds the communication program's process-wide state as public members of a partial module:
' working folder paths, connection and dial-up settings, version labels, status texts, data-access
' objects, lookup tables and gateway state. Any code in the project reads or assigns these fields
' directly, and nothing here enforces locking or an order of access. The folder paths are computed
' from Application.StartupPath when the module first initializes, while the DAL and DataTable
' fields start as Nothing and must be assigned before use.
Imports System.ServiceProcess.ServiceController
Imports DBTools.Log
Imports System.IO
Imports commonFS
Partial Module mdlCommon

    '#Region "Declare variable"

    Public gFileDownloadDir As String = Application.StartupPath & "\Downloads"
    ''' <summary>
    ''' Each path is the startup folder plus a fixed subfolder name; nothing here creates these
    ''' folders, so code that writes into them must make sure they exist.
    ''' </summary>
    Public gFileProcessDir As String = Application.StartupPath & "\FileProcess"
    Public gLostEntry As String = Application.StartupPath & "\LostEntry"
    Public gFileErrorProcessDir As String = Application.StartupPath & "\FileError"
    ''' <summary>
    ''' gAuto_Connect defaults to 0 while gAuto_DisConnect defaults to 120, so only the disconnect
    ''' setting has a nonzero starting value.
    ''' </summary>
    Public gAuto_Connect As Integer
    Public gAuto_DisConnect As Integer = 120

    '#End Region

    Public gUseGateway As String = "0"
    Public gOrder_Type As String = "01"
    Public gDialup_User As String = "citad01"
    Public gDialup_Password As String = "DIALUP_PASSWORD_PLACEHOLDER"
    Public gTRX_LOOP As Integer = 3
    Public gPOS_TRX_DATE As Integer = 26

    Public clsMess_Con As Common.objMESSAGE

    'Ghi log test
    Public bWRITE_LOG As Boolean = False
    Public bWRITE_LOG_TEST As Boolean = False

    Public _Version As String = "COM301.1"
    Public _VersionNew As String = "CITAD 4.0.0.5.0.0"

    'Common
    Public gTRX_DATE As String
    Public gBANK_CODE As String
    Public gBANK_ID As String
    Public gTAD_ID As String
    Public gO_RPC_ID As String
    Public gVER_DATE As String
    'End Common

    'Declare constant variable
    Public Const cFILE_UPDATE_SUCCESS_DESC As String = "Đã cập nhật dữ liệu thành công"
    ''' <summary>
    ''' Status descriptions come in pairs, a Vietnamese text and an _EN English counterpart, so a
    ''' pair should be edited together to keep both languages consistent.
    ''' </summary>
    Public Const cFILE_DECRYPT_SUCCESS_DESC As String = "Đã giải mã dữ liệu thành công"
    Public Const cFILE_UPDATE_ERROR_DESC As String = "Lỗi không cập nhật được dữ liệu"

    Public Const cFILE_UPDATE_SUCCESS_DESC_EN As String = "Updated file succeed"
    Public Const cFILE_UPDATE_ERROR_DESC_EN As String = "Updated file fail"
    Public Const cFILE_DECRYPT_SUCCESS_DESC_EN As String = "Decrypted file succeed"
    Public Const cFILE_DECRYPT_ERROR_DESC_EN As String = "Decrypted file fail"
    Public Const cFILE_DECRYPT_ERROR_DESC As String = "Giải mã không thành công"

    Public Const cFILE_RECV_SUCCESS_DESC As String = "Nhận file thành công"
    Public Const cFILE_RECV_SUCCESS_DESC_EN As String = "File received"
    Public Const cFILE_NOT_EXIST As String = "Không tồn tại file"
    Public Const cFILE_NOT_EXIST_EN As String = "File is not exist"
    Public Const cFILE_IS_PROCESSING As String = "Đang cập nhật file"
    Public Const cFILE_IS_PROCESSING_EN As String = "File is processing"

    'End Constance 

    Public clsDAL As DBTools.DAL
    ''' <summary>
    ''' Each kind of work has its own DAL field, so these code paths do not share one DAL object.
    ''' </summary>
    Public clsDALMessage As DBTools.DAL
    Public clsDALUpdateFile As DBTools.DAL
    Public clsDALUpdateHeaderTrailerFile As DBTools.DAL

    ''' <summary>
    ''' These tables are Nothing until loaded, so a reader that runs before loading gets a null
    ''' reference.
    ''' </summary>
    Public gDtCI_List As DataTable
    Public gDtFile_Info As DataTable
    Public gDtService_List As DataTable
    Public gDtRES_CODE As DataTable
    Public gDtHVFormat As DataTable

    'Gateway
    Public clsDALGW As DBTools.DAL
    Public frmGW As frmGateway
    Public objGWCITAD As clsGWCITAD
    Public gIKEY_SERIAL As String
    Public gFILE_PERCENT As String
    Public gMESSAGES_NUM As Integer
    Public gPERIOD_NORMAL As String
    Public gCONNECT_TYPE As String
    Public gPHONE_NUMBER As String
    Public lngUR_CODE As String
    Public Data_INIT As String
    Public gROUTING_CODE As String
    Public gERROR_CODE As String
    Public gOPTION_CODE As String
    Public gMSG_TYPE_FTL As String
    Public gSYSTEM_CODE As String
    Public gIMP_LETTER As String
    Public gTRX_STEP As String
    Public gBLOCK_SIZE As String
    Public gMODEM_TYPE As String

    ''' <summary>
    ''' Unlike the other object fields, gFTP_FCE is created with New and exists as soon as the
    ''' module initializes.
    ''' </summary>
    Public gFTP_FCE As New Common.ftpFCE

#Region " DLL import "

    Public Const gAuthorZip As String = "ZIP_PASSWORD_PLACEHOLDER"

#End Region


End Module
