Option Strict Off
Option Explicit On
''' <summary>
''' Layout of a file-list reply: a 28-character header (4+4+12+4+4 at offsets 0, 4, 8, 20, 24), then
''' 99-character entries (name 25 at 0, size 10 at 25, key 64 at 35).
''' </summary>
Public Class cls_Ft_Message_List

    ''' <summary>
    ''' Declared without As, so with Option Strict Off each field is an Object holding a boxed
    ''' Integer after New runs, and Nothing before.
    ''' </summary>
    Public COMM_LIST_LEN
    Public CTR_LIST_LEN
    Public SYS_TYPE_LEN
    Public MSG_TYPE_LEN
    Public SENDER_LEN
    Public RES_CODE_LEN
    Public FILE_NO_LEN
    Public LIST_SYS_TYPE_POS
    Public LIST_MSG_TYPE_POS
    Public LIST_SENDER_POS
    Public LIST_RES_CODE_POS
    Public LIST_FILE_NO_POS

    '------ File_Infor---------------------
    Public FILE_NAME_LEN
    Public FILE_SIZE_LEN
    Public FILE_KEY_LEN
    Public LIST_FILE_NAME_POS
    Public LIST_FILE_SIZE_POS
    Public LIST_FILE_KEY_POS
    ''' <summary>
    ''' Every field is public and writable, so a caller changing one after construction changes the
    ''' layout for anything reading this instance.
    ''' </summary>
    Public Sub New()
        COMM_LIST_LEN = 28
        CTR_LIST_LEN = 99
        SYS_TYPE_LEN = 4
        MSG_TYPE_LEN = 4
        SENDER_LEN = 12
        RES_CODE_LEN = 4
        FILE_NO_LEN = 4
        LIST_SYS_TYPE_POS = 0
        LIST_MSG_TYPE_POS = 4
        LIST_SENDER_POS = 8
        ' Each header position is the previous position plus its length: 8 + 12 = 20, and 24 + 4 =
        ' 28 = COMM_LIST_LEN.
        LIST_RES_CODE_POS = 20
        LIST_FILE_NO_POS = 24
        FILE_NAME_LEN = 25
        FILE_SIZE_LEN = 10
        FILE_KEY_LEN = 64
        LIST_FILE_NAME_POS = 0
        LIST_FILE_SIZE_POS = 25
        ' 25 + 10 = 35, and 35 + 64 = 99 = CTR_LIST_LEN, so the three entry fields fill the entry
        ' exactly.
        LIST_FILE_KEY_POS = 35
    End Sub

End Class
