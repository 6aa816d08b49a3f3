' Holds the fixed-width layout of a file-transfer control record: each field's length and
' zero-based start offset, all set in the constructor. Each offset is the previous offset plus the
' previous field's length, so the fields sit back to back from 0 to 423.
Option Strict Off
Option Explicit On
Public Class clsFt_Message
    Public SYS_TYPE_LEN As Short
    Public MSG_TYPE_LEN As Short
    Public SENDER_LEN As Short
    Public RECEIVER_LEN As Short
    Public FILE_NAME_LEN As Short
    Public FULL_FILE_NAME_LEN As Short
    Public APPL_NAME_LEN As Short
    Public BLOCK_SIZE_LEN As Short
    Public DESCRIPTION_LEN As Short
    Public FILE_SIZE_LEN As Short
    Public HASH_VALUE_LEN As Short
    Public ORIGINAL_TIME_LEN As Short
    Public CREATED_TIME_LEN As Short
    Public RES_CODE_LEN As Short
    Public BANK_CODE_LEN
    Public CTR_SYS_TYPE_POS As Short
    Public CTR_MSG_TYPE_POS As Short
    Public CTR_SENDER_POS As Short
    Public CTR_RECEIVER_POS As Short
    Public CTR_FILE_NAME_POS As Short
    Public CTR_FULL_FILE_NAME_POS As Short
    Public CTR_APPL_NAME_POS As Short
    Public CTR_BLOCK_SIZE_POS As Short
    Public CTR_DESCRIPTION_POS As Short
    Public CTR_FILE_SIZE_POS As Short
    Public CTR_HASH_VALUE_POS As Short
    Public CTR_ORIGINAL_TIME_POS As Short
    Public CTR_CREATED_TIME_POS As Short
    Public CTR_RES_CODE_POS As Short
    Public CTR_BANK_CODE_POS
    Public logflaglvss As Short
    Public ROUTING_CODE_LEN
    Public ERROR_CODE_LEN
    Public OPTION_LEN
    Public MESSAGE_LEN
    Public Sub New()
        SYS_TYPE_LEN = 4
        MSG_TYPE_LEN = 4
        SENDER_LEN = 12
        RECEIVER_LEN = 12
        FILE_NAME_LEN = 25
        FULL_FILE_NAME_LEN = 70
        APPL_NAME_LEN = 4
        BLOCK_SIZE_LEN = 10
        DESCRIPTION_LEN = 200
        FILE_SIZE_LEN = 10
        HASH_VALUE_LEN = 40
        ORIGINAL_TIME_LEN = 8
        CREATED_TIME_LEN = 8
        RES_CODE_LEN = 4
        BANK_CODE_LEN = 12
        ' Positions are computed once here from the length fields, so changing a public length
        ' after construction leaves every offset unchanged.
        CTR_SYS_TYPE_POS = 0
        CTR_MSG_TYPE_POS = CTR_SYS_TYPE_POS + SYS_TYPE_LEN
        CTR_SENDER_POS = CTR_MSG_TYPE_POS + MSG_TYPE_LEN
        CTR_RECEIVER_POS = CTR_SENDER_POS + SENDER_LEN
        CTR_FILE_NAME_POS = CTR_RECEIVER_POS + RECEIVER_LEN
        ' Example: the file name starts at 4+4+12+12 = 32, so the full file name starts at 32+25 =
        ' 57.
        CTR_FULL_FILE_NAME_POS = CTR_FILE_NAME_POS + FILE_NAME_LEN
        CTR_APPL_NAME_POS = CTR_FULL_FILE_NAME_POS + FULL_FILE_NAME_LEN
        CTR_BLOCK_SIZE_POS = CTR_APPL_NAME_POS + APPL_NAME_LEN
        CTR_DESCRIPTION_POS = CTR_BLOCK_SIZE_POS + BLOCK_SIZE_LEN
        CTR_FILE_SIZE_POS = CTR_DESCRIPTION_POS + DESCRIPTION_LEN
        CTR_HASH_VALUE_POS = CTR_FILE_SIZE_POS + FILE_SIZE_LEN
        CTR_ORIGINAL_TIME_POS = CTR_HASH_VALUE_POS + HASH_VALUE_LEN
        CTR_CREATED_TIME_POS = CTR_ORIGINAL_TIME_POS + ORIGINAL_TIME_LEN
        CTR_RES_CODE_POS = CTR_CREATED_TIME_POS + CREATED_TIME_LEN
        ' The literal 411 equals the result-code offset 407 plus its length 4, so the bank code
        ' continues the chain by hand and must be updated if any earlier length changes.
        CTR_BANK_CODE_POS = 411
        logflaglvss = 1
        ROUTING_CODE_LEN = 30
        ERROR_CODE_LEN = 4
        OPTION_LEN = 8
        ' 423 is the bank code offset 411 plus its 12 characters, which is the end of the last
        ' field.
        MESSAGE_LEN = 423
    End Sub

End Class
