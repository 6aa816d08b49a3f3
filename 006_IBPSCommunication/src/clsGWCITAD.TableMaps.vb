' Registers column-mapping entries on six map objects and copies gateway-wide parameters into this
' instance's fields. Each Define… method calls RegisterMap on one map with a first name, a second
' name, a type (String everywhere here), a number and a default value. The two CI maps take their
' TAD_ID default from _TAD_ID, which subSetGWParam fills from gTAD_ID. That default is read when
' the Define… method runs, so subSetGWParam has to run before DefineMapGW2CITable and
' DefineMapGWADD2CITable if those entries are to carry the gateway's TAD_ID.
Imports Common
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.String
Imports System.Math
Imports DBTools

Partial Public Class clsGWCITAD
#Region "Variables"

#End Region
#Region "Map Table Header to CI"
    ''' <summary>
    ''' Fills _MapGW2CITable in the order the RegisterMap calls appear. Most entries use the same
    ''' name on both sides. Five pairs rename a *_CODE name to an *_ID name (for example O_CI_CODE
    ''' to O_CI_ID), and FILE_NAME pairs with FILE_CORE. Entries whose first name is "1" carry fixed
    ''' defaults such as "0200" and "H". The last three entries put "1" in the second position
    ''' instead. Any change here probably needs the same change in DefineMapGWADD2CITable, whose
    ''' list matches this one entry for entry.
    ''' </summary>
    Private Sub DefineMapGW2CITable()
        With _MapGW2CITable
            ' TRX_DATE is registered with the number 8 here. The compare map also uses 8, but the
            ' four GW maps below use 16, so the same column has different numbers depending on
            ' which map is used.
            .RegisterMap("TRX_DATE", "TRX_DATE", GetType(String), 8, "")
            .RegisterMap("TRX_TYPE", "TRX_TYPE", GetType(String), 6, "")
            .RegisterMap("SD_TIME", "SD_TIME", GetType(String), 14, "")
            ' RESPONSE_CODE, AMOUNT and E_SIGN are the only entries in this map whose default is
            ' DBNull.Value rather than an empty string. Code reading this map gets a database null
            ' for them instead of "".
            .RegisterMap("RESPONSE_CODE", "RESPONSE_CODE", GetType(String), 4, DBNull.Value)
            .RegisterMap("SERIAL_NO", "SERIAL_NO", GetType(String), 8, "")
            ' The *_CODE names pair with *_ID names on the other side. The compare map lists the
            ' same pairs in the opposite order, with O_CI_ID first and O_CI_CODE second.
            .RegisterMap("O_CI_CODE", "O_CI_ID", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE", "R_CI_ID", GetType(String), 12, "")
            .RegisterMap("O_INDIRECT_CODE", "O_INDIRECT_ID", GetType(String), 12, "")
            .RegisterMap("R_INDIRECT_CODE", "R_INDIRECT_ID", GetType(String), 12, "")
            .RegisterMap("FEE_CI_CODE", "FEE_CI_ID", GetType(String), 12, "")
            ' This is the one entry whose two names differ in more than a suffix: FILE_NAME on the
            ' first side pairs with FILE_CORE on the second.
            .RegisterMap("FILE_NAME", "FILE_CORE", GetType(String), 25, "")
            .RegisterMap("CURRENCY", "CURRENCY", GetType(String), 3, "")
            ' AMOUNT is a String with the number 22 and a DBNull.Value default. The compare map
            ' registers it with 44 and the GW maps with 44 as well.
            .RegisterMap("AMOUNT", "AMOUNT", GetType(String), 22, DBNull.Value)
            .RegisterMap("SD_NAME", "SD_NAME", GetType(String), 70, "")
            .RegisterMap("SD_ADDR", "SD_ADDR", GetType(String), 100, "")
            .RegisterMap("SD_ACCNT", "SD_ACCNT", GetType(String), 25, "")
            .RegisterMap("RV_NAME", "RV_NAME", GetType(String), 70, "")
            .RegisterMap("RV_ADDR", "RV_ADDR", GetType(String), 100, "")
            .RegisterMap("RV_ACCNT", "RV_ACCNT", GetType(String), 25, "")
            .RegisterMap("CONTENT", "CONTENT", GetType(String), 210, "")
            .RegisterMap("OPERT1", "OPERT1", GetType(String), 2, "")
            .RegisterMap("OPERT2", "OPERT2", GetType(String), 3, "")
            .RegisterMap("RELATION_NO", "RELATION_NO", GetType(String), 40, "")
            .RegisterMap("SD_IDENTIFY", "SD_IDENTIFY", GetType(String), 25, "")
            .RegisterMap("RV_IDENTIFY", "RV_IDENTIFY", GetType(String), 25, "")
            .RegisterMap("AUTHORIZED", "AUTHORIZED", GetType(String), 1, "")
            .RegisterMap("FEE_FLAG", "FEE_FLAG", GetType(String), 1, "")
            .RegisterMap("REFERENCE", "REFERENCE", GetType(String), 100, "")
            .RegisterMap("TAX_CODE", "TAX_CODE", GetType(String), 25, "")
            .RegisterMap("SD_CODE", "SD_CODE", GetType(String), 20, "")
            .RegisterMap("RV_CODE", "RV_CODE", GetType(String), 20, "")
            .RegisterMap("ORIG_ID", "ORIG_ID", GetType(String), 16, "")
            .RegisterMap("CONFIRM_ID", "CONFIRM_ID", GetType(String), 16, "")
            .RegisterMap("APPR_ID", "APPR_ID", GetType(String), 16, "")
            .RegisterMap("CREATE_TIME", "CREATE_TIME", GetType(String), 14, "")
            .RegisterMap("APPR_TIME", "APPR_TIME", GetType(String), 14, "")
            .RegisterMap("MAC", "MAC", GetType(String), 28, "")
            .RegisterMap("EX_E_SIGN", "EX_E_SIGN", GetType(String), 200, "")
            ' E_SIGN falls back to DBNull.Value, while the EX_E_SIGN entry just above it, with the
            ' same number 200, falls back to "".
            .RegisterMap("E_SIGN", "E_SIGN", GetType(String), 200, DBNull.Value)
            ' From here to APPR_IN_TIME, every entry uses "1" as the first name, so its value
            ' comes only from the default given in the call. GTW_FLAG starts at "0" and PROCESS at
            ' "1".
            .RegisterMap("1", "GTW_FLAG", GetType(String), 1, "0")
            ' The default is the value _TAD_ID holds at the moment this line runs. If
            ' subSetGWParam has not run yet, the map keeps whatever _TAD_ID held before that.
            .RegisterMap("1", "TAD_ID", GetType(String), 5, _TAD_ID)
            .RegisterMap("1", "PROCESS", GetType(String), 1, "1")
            .RegisterMap("1", "TRX_STATUS", GetType(String), 15, "")
            .RegisterMap("1", "MSG_KEY", GetType(String), 12, "")
            ' MSG_TYPE defaults to "0200" and INPUT_TYPE, just below, to "H". These are the only
            ' non-empty text defaults in this group apart from the flag values.
            .RegisterMap("1", "MSG_TYPE", GetType(String), 4, "0200")
            .RegisterMap("1", "INPUT_TYPE", GetType(String), 1, "H")
            .RegisterMap("1", "APPR_IN_ID", GetType(String), 16, "")
            .RegisterMap("1", "APPR_IN_TIME", GetType(String), 14, "")
            ' These three entries reverse the placeholder position, naming a real column first and
            ' "1" second. CREATE_FILE_RESULT_FLAG and TYPE_FLAG default to "0".
            .RegisterMap("CREATE_FILE_RESULT_FLAG", "1", GetType(String), 1, "0")
            .RegisterMap("TYPE_FLAG", "1", GetType(String), 1, "0")
            ' CHECK_CODE defaults to "05" here. The compare map registers the same "05" for its
            ' CHECK_CODE entry.
            .RegisterMap("CHECK_CODE", "1", GetType(String), 2, "05")
        End With
    End Sub
#End Region
#Region "Map Compare to GW"
    ''' <summary>
    ''' Fills _MapCOMPARE2GW. Its names are mostly the same column names as the CI map, but several
    ''' numbers are larger. For example, AMOUNT is 44 against 22, CONTENT is 420 against 210, and
    ''' SERIAL_NO is 40 against 8. Entries with "0" as the first name take only their default.
    ''' </summary>
    Private Sub DefineMapCOMPARE2GWTable()
        With _MapCOMPARE2GW
            .RegisterMap("AMOUNT", " AMOUNT", GetType(String), 44, "")
            .RegisterMap("APPR_ID", " APPR_ID", GetType(String), 32, "")
            .RegisterMap("AUTHORIZED", " AUTHORIZED", GetType(String), 2, "")
            ' CHECK_CODE has no first-side column and defaults to "05". That matches the default
            ' the CI maps register for the same name.
            .RegisterMap("0", " CHECK_CODE", GetType(String), 4, "05")
            .RegisterMap("CONTENT", " CONTENT", GetType(String), 420, "")
            .RegisterMap("0", " CREATE_FILE_RESULT_FLAG", GetType(String), 1, "0")
            .RegisterMap("CURRENCY", " CURRENCY", GetType(String), 6, "")
            .RegisterMap("E_SIGN", " E_SIGN", GetType(String), 400, "")
            ' This is the only entry pairing an ERR_STATUS name with an Err_Msg name. Neither name
            ' appears in any other map in this class.
            .RegisterMap("ERR_STATUS", " Err_Msg", GetType(String), 400, "")
            ' FEE_CI_ID here pairs with FEE_CI_CODE, the reverse of the FEE_CI_CODE to FEE_CI_ID
            ' pairing in the CI map. O_CI, R_CI, O_INDIRECT and R_INDIRECT follow the same
            ' reversal below.
            .RegisterMap("FEE_CI_ID", " FEE_CI_CODE", GetType(String), 24, "")
            .RegisterMap("FEE_FLAG", " FEE_FLAG", GetType(String), 2, "")
            ' GTW_FLAG is the only entry in this map with the placeholder on the second side
            ' rather than the first.
            .RegisterMap("GTW_FLAG", " 0", GetType(String), 50, "")
            .RegisterMap("0", " MAC", GetType(String), 420, "")
            ' O_CI_ID pairs with the O_CI_CODE name, and the number is 24 here against 12 in the
            ' CI map.
            .RegisterMap("O_CI_ID", "O_CI_CODE", GetType(String), 24, "")
            .RegisterMap("O_INDIRECT_ID", " O_INDIRECT_CODE", GetType(String), 24, "")
            .RegisterMap("OPERT1", " OPERT1", GetType(String), 6, "")
            .RegisterMap("OPERT2", " OPERT2", GetType(String), 60, "")
            .RegisterMap("R_CI_ID", " R_CI_CODE", GetType(String), 24, "")
            .RegisterMap("R_INDIRECT_ID", " R_INDIRECT_CODE", GetType(String), 24, "")
            .RegisterMap("REFERENCE", " REFERENCE", GetType(String), 80, "")
            .RegisterMap("RELATION_NO", " RELATION_NO", GetType(String), 40, "")
            .RegisterMap("RESPONSE_CODE", " RESPONSE_CODE", GetType(String), 50, "")
            .RegisterMap("RV_ACCNT", " RV_ACCNT", GetType(String), 200, "")
            .RegisterMap("RV_ADDR", " RV_ADDR", GetType(String), 40, "")
            .RegisterMap("RV_CODE", " RV_CODE", GetType(String), 50, "")
            .RegisterMap("RV_IDENTIFY", " RV_IDENTIFY", GetType(String), 140, "")
            .RegisterMap("RV_NAME", " RV_NAME", GetType(String), 50, "")
            .RegisterMap("SD_ACCNT", " SD_ACCNT", GetType(String), 200, "")
            .RegisterMap("SD_ADDR", " SD_ADDR", GetType(String), 40, "")
            .RegisterMap("SD_CODE", " SD_CODE", GetType(String), 50, "")
            .RegisterMap("SD_IDENTIFY", " SD_IDENTIFY", GetType(String), 140, "")
            .RegisterMap("SD_NAME", " SD_NAME", GetType(String), 28, "")
            .RegisterMap("SERIAL_NO", " SERIAL_NO", GetType(String), 40, "")
            .RegisterMap("TAX_CODE", " TAX_CODE", GetType(String), 12, "")
            .RegisterMap("TRX_DATE", " TRX_DATE", GetType(String), 8, "")
            .RegisterMap("TRX_TYPE", " TRX_TYPE", GetType(String), 6, "")
            ' TYPE_FLAG closes the list with an empty default. In the CI maps, TYPE_FLAG defaults
            ' to "0".
            .RegisterMap("0", "TYPE_FLAG", GetType(String), 1, "")
        End With
    End Sub
#End Region
#Region "Map GW to GW HV11D"
    ''' <summary>
    ''' Fills _MapGW2HV11D, pairing gateway column names with F-numbered names. Only the entries
    ''' naming a real first-side column carry data. Every "0" entry relies on its default, which is
    ''' "" except for F0. The HV11D list is the only one of the four GW maps that has both F8 and
    ''' F106 together with F57. It uses F84 and F89 for the originating and receiving CI codes.
    ''' </summary>
    Private Sub DefineMapGW2HV11DTable()
        With _MapGW2HV11D
            ' AMOUNT pairs with F27 and the number 44 in all four GW maps, so a change to the
            ' AMOUNT entry should be repeated in each of them.
            .RegisterMap("AMOUNT", " F27", GetType(String), 44, "")
            .RegisterMap("0", " F90", GetType(String), 2, "")
            .RegisterMap("0", " F57", GetType(String), 8, "")
            .RegisterMap("0", " F140", GetType(String), 16, "")
            .RegisterMap("0", " F105", GetType(String), 4, "")
            .RegisterMap("CONTENT", " F34", GetType(String), 420, "")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", " CREATE_FILE_RESULT_FLAG", GetType(String), 1, "")
            .RegisterMap("0", " F69", GetType(String), 4, "")
            .RegisterMap("CURRENCY", " F26", GetType(String), 6, "")
            .RegisterMap("E_SIGN", " F200", GetType(String), 400, "")
            .RegisterMap("EX_E_SIGN", " F17", GetType(String), 20, "")
            .RegisterMap("0", " F35", GetType(String), 14, "")
            .RegisterMap("0", " F25", GetType(String), 24, "")
            .RegisterMap("0", " F117", GetType(String), 12, "")
            .RegisterMap("0", " F95", GetType(String), 40, "")
            .RegisterMap("0", " F94", GetType(String), 40, "")
            .RegisterMap("0", " F80", GetType(String), 2, "")
            ' F0 is the only F-numbered entry in these maps with a non-empty default, "0", and the
            ' only one with the number 9.
            .RegisterMap("0", " F0", GetType(String), 9, "0")
            .RegisterMap("0", " F13", GetType(String), 2, "")
            .RegisterMap("0", " F18", GetType(String), 2, "")
            ' O_CI_CODE pairs with F84 and R_CI_CODE with F89 in this map and in the LV11D map.
            ' The HHV11D and HLV11D maps pair the same two names with F21 and F22 instead.
            .RegisterMap("O_CI_CODE", "F84", GetType(String), 10, "")
            .RegisterMap("R_CI_CODE", " F89", GetType(String), 16, "")
            .RegisterMap("O_INDIRECT_CODE", " F7", GetType(String), 16, "")
            .RegisterMap("R_INDIRECT_CODE", " F19", GetType(String), 16, "")
            ' F8 is registered only in this map. LV11D, HHV11D and HLV11D have no F8 entry.
            .RegisterMap("0", " F8", GetType(String), 10, "")
            .RegisterMap("0", " F85", GetType(String), 4, "")
            .RegisterMap("OPERT1", " F36", GetType(String), 4, "")
            .RegisterMap("OPERT2", " F37", GetType(String), 6, "")
            .RegisterMap("0", " F38", GetType(String), 80, "")
            .RegisterMap("0", " F87", GetType(String), 2, "")
            .RegisterMap("0", " F88", GetType(String), 28, "")
            .RegisterMap("0", " F20", GetType(String), 10, "")
            .RegisterMap("0", " F91", GetType(String), 4, "")
            .RegisterMap("0", " F106", GetType(String), 4, "")
            ' RESPONSE_CODE pairs with F10 and the number 8. The CI map gives RESPONSE_CODE the
            ' number 4 and a DBNull.Value default; here it falls back to "".
            .RegisterMap("RESPONSE_CODE", " F10", GetType(String), 8, "")
            .RegisterMap("RV_ACCNT", " F33", GetType(String), 50, "")
            .RegisterMap("RV_ADDR", " F32", GetType(String), 140, "")
            .RegisterMap("RV_NAME", " F31", GetType(String), 140, "")
            .RegisterMap("SD_ACCNT", " F30", GetType(String), 50, "")
            .RegisterMap("SD_ADDR", " F29", GetType(String), 140, "")
            .RegisterMap("SD_NAME", " F28", GetType(String), 140, "")
            .RegisterMap("SERIAL_NO", " F11", GetType(String), 16, "")
            .RegisterMap("0", " F97", GetType(String), 16, "")
            .RegisterMap("0", " F14", GetType(String), 10, "")
            .RegisterMap("0", " F15", GetType(String), 10, "")
            ' TRX_DATE pairs with F102 and the number 16, twice the 8 used for TRX_DATE in the CI
            ' and compare maps.
            .RegisterMap("TRX_DATE", " F102", GetType(String), 16, "")
            .RegisterMap("0", " F79", GetType(String), 60, "")
            .RegisterMap("0", " F16", GetType(String), 12, "")
            .RegisterMap("0", " F104", GetType(String), 2, "")
            .RegisterMap("0", " F23", GetType(String), 4, "")
            ' TRX_TYPE pairs with F3 and the number 12, against 6 in the CI and compare maps.
            .RegisterMap("TRX_TYPE", " F3", GetType(String), 12, "")

        End With
    End Sub
#End Region
#Region "Map GW to GW LV11D"
    ''' <summary>
    ''' Fills _MapGW2LV11D. Its list is the HV11D list without F8 and F106, with F40, F56, F96 and
    ''' F98 appended at the end. Like HV11D, it sends the CI codes to F84 and F89.
    ''' </summary>
    Private Sub DefineMapGW2LV11DTable()
        With _MapGW2LV11D
            ' The shared entries keep the same names, numbers and defaults as in the HV11D map.
            ' Only the presence of F8, F106 and the four trailing F fields tells the two maps
            ' apart.
            .RegisterMap("AMOUNT", " F27", GetType(String), 44, "")
            .RegisterMap("0", " F90", GetType(String), 2, "")
            .RegisterMap("0", " F57", GetType(String), 8, "")
            .RegisterMap("0", " F140", GetType(String), 16, "")
            .RegisterMap("0", " F105", GetType(String), 4, "")
            .RegisterMap("CONTENT", " F34", GetType(String), 420, "")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", " CREATE_FILE_RESULT_FLAG", GetType(String), 1, "")
            .RegisterMap("0", " F69", GetType(String), 4, "")
            .RegisterMap("CURRENCY", " F26", GetType(String), 6, "")
            .RegisterMap("E_SIGN", " F200", GetType(String), 400, "")
            .RegisterMap("EX_E_SIGN", " F17", GetType(String), 20, "")
            .RegisterMap("0", " F35", GetType(String), 14, "")
            .RegisterMap("0", " F25", GetType(String), 24, "")
            .RegisterMap("0", " F117", GetType(String), 12, "")
            .RegisterMap("0", " F95", GetType(String), 40, "")
            .RegisterMap("0", " F94", GetType(String), 40, "")
            .RegisterMap("0", " F80", GetType(String), 2, "")
            .RegisterMap("0", " F0", GetType(String), 9, "0")
            .RegisterMap("0", " F13", GetType(String), 2, "")
            .RegisterMap("0", " F18", GetType(String), 2, "")
            ' O_CI_CODE pairs with F84 here, matching HV11D, not the F21 used by the two
            ' H-prefixed maps below.
            .RegisterMap("O_CI_CODE", " F84", GetType(String), 10, "")
            .RegisterMap("R_CI_CODE", " F89", GetType(String), 16, "")
            .RegisterMap("O_INDIRECT_CODE", " F7", GetType(String), 16, "")
            .RegisterMap("R_INDIRECT_CODE", " F19", GetType(String), 16, "")
            .RegisterMap("0", " F85", GetType(String), 4, "")
            .RegisterMap("OPERT1", " F36", GetType(String), 4, "")
            .RegisterMap("OPERT2", " F37", GetType(String), 6, "")
            .RegisterMap("0", " F38", GetType(String), 80, "")
            .RegisterMap("0", " F87", GetType(String), 2, "")
            .RegisterMap("0", " F88", GetType(String), 28, "")
            .RegisterMap("0", " F20", GetType(String), 10, "")
            .RegisterMap("0", " F91", GetType(String), 4, "")
            .RegisterMap("RESPONSE_CODE", " F10", GetType(String), 8, "")
            .RegisterMap("RV_ACCNT", " F33", GetType(String), 50, "")
            .RegisterMap("RV_ADDR", " F32", GetType(String), 140, "")
            .RegisterMap("RV_NAME", " F31", GetType(String), 140, "")
            .RegisterMap("SD_ACCNT", " F30", GetType(String), 50, "")
            .RegisterMap("SD_ADDR", " F29", GetType(String), 140, "")
            .RegisterMap("SD_NAME", " F28", GetType(String), 140, "")
            .RegisterMap("SERIAL_NO", " F11", GetType(String), 16, "")
            .RegisterMap("0", " F97", GetType(String), 16, "")
            .RegisterMap("0", " F14", GetType(String), 10, "")
            .RegisterMap("0", " F15", GetType(String), 10, "")
            .RegisterMap("TRX_DATE", " F102", GetType(String), 16, "")
            .RegisterMap("0", " F79", GetType(String), 60, "")
            .RegisterMap("0", " F16", GetType(String), 12, "")
            .RegisterMap("0", " F104", GetType(String), 2, "")
            .RegisterMap("0", " F23", GetType(String), 4, "")
            .RegisterMap("TRX_TYPE", " F3", GetType(String), 12, "")
            ' F40, F56, F96 and F98 appear only in this map and in the HLV11D map, and each has an
            ' empty default.
            .RegisterMap("0", " F40", GetType(String), 4, "")
            .RegisterMap("0", " F56", GetType(String), 2, "")
            .RegisterMap("0", " F96", GetType(String), 2, "")
            .RegisterMap("0", " F98", GetType(String), 2, "")

        End With
    End Sub
#End Region
#Region "Map GW to GW HHV11D"
    ''' <summary>
    ''' Fills _MapGW2HHV11D. It has no F57 entry and keeps F106. It pairs the CI codes with F21 and
    ''' F22 rather than F84 and F89, and adds F55, which no other map registers.
    ''' </summary>
    Private Sub DefineMapGW2HHV11DTable()
        With _MapGW2HHV11D
            .RegisterMap("AMOUNT", " F27", GetType(String), 44, "")
            .RegisterMap("0", " F90", GetType(String), 2, "")
            ' F57 is left out of this map, while the other three GW maps register it with the
            ' number 8.
            .RegisterMap("0", " F140", GetType(String), 16, "")
            .RegisterMap("0", " F105", GetType(String), 4, "")
            .RegisterMap("CONTENT", " F34", GetType(String), 420, "")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", " CREATE_FILE_RESULT_FLAG", GetType(String), 1, "")
            .RegisterMap("0", " F69", GetType(String), 4, "")
            .RegisterMap("CURRENCY", " F26", GetType(String), 6, "")
            .RegisterMap("E_SIGN", " F200", GetType(String), 400, "")
            .RegisterMap("EX_E_SIGN", " F17", GetType(String), 20, "")
            .RegisterMap("0", " F35", GetType(String), 14, "")
            .RegisterMap("0", " F25", GetType(String), 24, "")
            .RegisterMap("0", " F117", GetType(String), 12, "")
            .RegisterMap("0", " F95", GetType(String), 40, "")
            .RegisterMap("0", " F94", GetType(String), 40, "")
            .RegisterMap("0", " F80", GetType(String), 2, "")
            .RegisterMap("0", " F0", GetType(String), 9, "0")
            .RegisterMap("0", " F13", GetType(String), 2, "")
            .RegisterMap("0", " F18", GetType(String), 2, "")
            .RegisterMap("0", " F85", GetType(String), 4, "")
            .RegisterMap("OPERT1", " F36", GetType(String), 4, "")
            .RegisterMap("OPERT2", " F37", GetType(String), 6, "")
            .RegisterMap("0", " F38", GetType(String), 80, "")
            .RegisterMap("0", " F87", GetType(String), 2, "")
            .RegisterMap("0", " F88", GetType(String), 28, "")
            .RegisterMap("0", " F20", GetType(String), 10, "")
            .RegisterMap("0", " F91", GetType(String), 4, "")
            .RegisterMap("0", " F106", GetType(String), 4, "")
            .RegisterMap("RESPONSE_CODE", " F10", GetType(String), 8, "")
            .RegisterMap("RV_ACCNT", " F33", GetType(String), 50, "")
            .RegisterMap("RV_ADDR", " F32", GetType(String), 140, "")
            .RegisterMap("RV_NAME", " F31", GetType(String), 140, "")
            .RegisterMap("SD_ACCNT", " F30", GetType(String), 50, "")
            .RegisterMap("SD_ADDR", " F29", GetType(String), 140, "")
            .RegisterMap("SD_NAME", " F28", GetType(String), 140, "")
            .RegisterMap("SERIAL_NO", " F11", GetType(String), 16, "")
            .RegisterMap("0", " F97", GetType(String), 16, "")
            .RegisterMap("0", " F14", GetType(String), 10, "")
            .RegisterMap("0", " F15", GetType(String), 10, "")
            .RegisterMap("TRX_DATE", " F102", GetType(String), 16, "")
            .RegisterMap("0", " F79", GetType(String), 60, "")
            .RegisterMap("0", " F16", GetType(String), 12, "")
            .RegisterMap("0", " F104", GetType(String), 2, "")
            .RegisterMap("0", " F23", GetType(String), 4, "")
            .RegisterMap("TRX_TYPE", " F3", GetType(String), 12, "")
            ' O_CI_CODE pairs with F21 and R_CI_CODE with F22, with the numbers 10 and 16, the
            ' same as F84 and F89 in the HV11D and LV11D maps.
            .RegisterMap("O_CI_CODE", " F21", GetType(String), 10, "")
            .RegisterMap("R_CI_CODE", " F22", GetType(String), 16, "")
            .RegisterMap("O_INDIRECT_CODE", " F7", GetType(String), 16, "")
            .RegisterMap("R_INDIRECT_CODE", " F19", GetType(String), 16, "")
            ' F55 is registered only in this map, with the number 2 and an empty default.
            .RegisterMap("0", " F55", GetType(String), 2, "")
        End With
    End Sub
#End Region
#Region "Map GW to GW HLV11D"
    ''' <summary>
    ''' Fills _MapGW2HLV11D. It matches the LV11D list, including F57 and the four trailing fields
    ''' F40, F56, F96 and F98, but pairs the CI codes with F21 and F22 as HHV11D does.
    ''' </summary>
    Private Sub DefineMapGW2HLV11DTable()
        With _MapGW2HLV11D
            .RegisterMap("AMOUNT", " F27", GetType(String), 44, "")
            .RegisterMap("0", " F90", GetType(String), 2, "")
            .RegisterMap("0", " F57", GetType(String), 8, "")
            .RegisterMap("0", " F140", GetType(String), 16, "")
            .RegisterMap("0", " F105", GetType(String), 4, "")
            .RegisterMap("CONTENT", " F34", GetType(String), 420, "")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", " CREATE_FILE_RESULT_FLAG", GetType(String), 1, "")
            .RegisterMap("0", " F69", GetType(String), 4, "")
            .RegisterMap("CURRENCY", " F26", GetType(String), 6, "")
            .RegisterMap("E_SIGN", " F200", GetType(String), 400, "")
            .RegisterMap("EX_E_SIGN", " F17", GetType(String), 20, "")
            .RegisterMap("0", " F35", GetType(String), 14, "")
            .RegisterMap("0", " F25", GetType(String), 24, "")
            .RegisterMap("0", " F117", GetType(String), 12, "")
            .RegisterMap("0", " F95", GetType(String), 40, "")
            .RegisterMap("0", " F94", GetType(String), 40, "")
            .RegisterMap("0", " F80", GetType(String), 2, "")
            .RegisterMap("0", " F0", GetType(String), 9, "0")
            .RegisterMap("0", " F13", GetType(String), 2, "")
            .RegisterMap("0", " F18", GetType(String), 2, "")
            ' These two entries are the only difference in names between this map and the LV11D
            ' map.
            .RegisterMap("O_CI_CODE", " F21", GetType(String), 10, "")
            .RegisterMap("R_CI_CODE", " F22", GetType(String), 16, "")
            .RegisterMap("O_INDIRECT_CODE", " F7", GetType(String), 16, "")
            .RegisterMap("R_INDIRECT_CODE", " F19", GetType(String), 16, "")
            .RegisterMap("0", " F85", GetType(String), 4, "")
            .RegisterMap("OPERT1", " F36", GetType(String), 4, "")
            .RegisterMap("OPERT2", " F37", GetType(String), 6, "")
            .RegisterMap("0", " F38", GetType(String), 80, "")
            .RegisterMap("0", " F87", GetType(String), 2, "")
            .RegisterMap("0", " F88", GetType(String), 28, "")
            .RegisterMap("0", " F20", GetType(String), 10, "")
            .RegisterMap("0", " F91", GetType(String), 4, "")
            .RegisterMap("RESPONSE_CODE", " F10", GetType(String), 8, "")
            .RegisterMap("RV_ACCNT", " F33", GetType(String), 50, "")
            .RegisterMap("RV_ADDR", " F32", GetType(String), 140, "")
            .RegisterMap("RV_NAME", " F31", GetType(String), 140, "")
            .RegisterMap("SD_ACCNT", " F30", GetType(String), 50, "")
            .RegisterMap("SD_ADDR", " F29", GetType(String), 140, "")
            .RegisterMap("SD_NAME", " F28", GetType(String), 140, "")
            .RegisterMap("SERIAL_NO", " F11", GetType(String), 16, "")
            .RegisterMap("0", " F97", GetType(String), 16, "")
            .RegisterMap("0", " F14", GetType(String), 10, "")
            .RegisterMap("0", " F15", GetType(String), 10, "")
            .RegisterMap("TRX_DATE", " F102", GetType(String), 16, "")
            .RegisterMap("0", " F79", GetType(String), 60, "")
            .RegisterMap("0", " F16", GetType(String), 12, "")
            .RegisterMap("0", " F104", GetType(String), 2, "")
            .RegisterMap("0", " F23", GetType(String), 4, "")
            .RegisterMap("TRX_TYPE", " F3", GetType(String), 12, "")
            ' The trailing F40, F56, F96 and F98 entries match the end of the LV11D map, with the
            ' same numbers and empty defaults.
            .RegisterMap("0", " F40", GetType(String), 4, "")
            .RegisterMap("0", " F56", GetType(String), 2, "")
            .RegisterMap("0", " F96", GetType(String), 2, "")
            .RegisterMap("0", " F98", GetType(String), 2, "")
        End With
    End Sub
#End Region
#Region "Map GW ADD to CI"
    ''' <summary>
    ''' Fills _MapGWADD2CITable with the same entries, names, numbers and defaults as
    ''' DefineMapGW2CITable. It then adds a CONTENT_EX entry at the end, so the two methods must be
    ''' kept in step when either list changes.
    ''' </summary>
    Private Sub DefineMapGWADD2CITable()
        With _MapGWADD2CITable
            .RegisterMap("TRX_DATE", "TRX_DATE", GetType(String), 8, "")
            .RegisterMap("TRX_TYPE", "TRX_TYPE", GetType(String), 6, "")
            .RegisterMap("SD_TIME", "SD_TIME", GetType(String), 14, "")
            .RegisterMap("RESPONSE_CODE", "RESPONSE_CODE", GetType(String), 4, DBNull.Value)
            .RegisterMap("SERIAL_NO", "SERIAL_NO", GetType(String), 8, "")
            .RegisterMap("O_CI_CODE", "O_CI_ID", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE", "R_CI_ID", GetType(String), 12, "")
            .RegisterMap("O_INDIRECT_CODE", "O_INDIRECT_ID", GetType(String), 12, "")
            .RegisterMap("R_INDIRECT_CODE", "R_INDIRECT_ID", GetType(String), 12, "")
            .RegisterMap("FEE_CI_CODE", "FEE_CI_ID", GetType(String), 12, "")
            .RegisterMap("FILE_NAME", "FILE_CORE", GetType(String), 25, "")
            .RegisterMap("CURRENCY", "CURRENCY", GetType(String), 3, "")
            .RegisterMap("AMOUNT", "AMOUNT", GetType(String), 22, DBNull.Value)
            .RegisterMap("SD_NAME", "SD_NAME", GetType(String), 70, "")
            .RegisterMap("SD_ADDR", "SD_ADDR", GetType(String), 100, "")
            .RegisterMap("SD_ACCNT", "SD_ACCNT", GetType(String), 25, "")
            .RegisterMap("RV_NAME", "RV_NAME", GetType(String), 70, "")
            .RegisterMap("RV_ADDR", "RV_ADDR", GetType(String), 100, "")
            .RegisterMap("RV_ACCNT", "RV_ACCNT", GetType(String), 25, "")
            .RegisterMap("CONTENT", "CONTENT", GetType(String), 210, "")
            .RegisterMap("OPERT1", "OPERT1", GetType(String), 2, "")
            .RegisterMap("OPERT2", "OPERT2", GetType(String), 3, "")
            .RegisterMap("RELATION_NO", "RELATION_NO", GetType(String), 40, "")
            .RegisterMap("SD_IDENTIFY", "SD_IDENTIFY", GetType(String), 25, "")
            .RegisterMap("RV_IDENTIFY", "RV_IDENTIFY", GetType(String), 25, "")
            .RegisterMap("AUTHORIZED", "AUTHORIZED", GetType(String), 1, "")
            .RegisterMap("FEE_FLAG", "FEE_FLAG", GetType(String), 1, "")
            .RegisterMap("REFERENCE", "REFERENCE", GetType(String), 100, "")
            .RegisterMap("TAX_CODE", "TAX_CODE", GetType(String), 25, "")
            .RegisterMap("SD_CODE", "SD_CODE", GetType(String), 20, "")
            .RegisterMap("RV_CODE", "RV_CODE", GetType(String), 20, "")
            .RegisterMap("ORIG_ID", "ORIG_ID", GetType(String), 16, "")
            .RegisterMap("CONFIRM_ID", "CONFIRM_ID", GetType(String), 16, "")
            .RegisterMap("APPR_ID", "APPR_ID", GetType(String), 16, "")
            .RegisterMap("CREATE_TIME", "CREATE_TIME", GetType(String), 14, "")
            .RegisterMap("APPR_TIME", "APPR_TIME", GetType(String), 14, "")
            .RegisterMap("MAC", "MAC", GetType(String), 28, "")
            .RegisterMap("EX_E_SIGN", "EX_E_SIGN", GetType(String), 200, "")
            .RegisterMap("E_SIGN", "E_SIGN", GetType(String), 200, DBNull.Value)
            .RegisterMap("1", "GTW_FLAG", GetType(String), 1, "0")
            ' As in the CI map, this registers the value _TAD_ID holds when this method runs, so
            ' subSetGWParam must run first to supply the gateway's TAD_ID.
            .RegisterMap("1", "TAD_ID", GetType(String), 5, _TAD_ID)
            .RegisterMap("1", "PROCESS", GetType(String), 1, "1")
            .RegisterMap("1", "TRX_STATUS", GetType(String), 15, "")
            .RegisterMap("1", "MSG_KEY", GetType(String), 12, "")
            .RegisterMap("1", "MSG_TYPE", GetType(String), 4, "0200")
            .RegisterMap("1", "INPUT_TYPE", GetType(String), 1, "H")
            .RegisterMap("1", "APPR_IN_ID", GetType(String), 16, "")
            .RegisterMap("1", "APPR_IN_TIME", GetType(String), 14, "")
            .RegisterMap("CREATE_FILE_RESULT_FLAG", "1", GetType(String), 1, "0")
            .RegisterMap("TYPE_FLAG", "1", GetType(String), 1, "0")
            .RegisterMap("CHECK_CODE", "1", GetType(String), 2, "05")
            ' CONTENT_EX is the only entry not found in the CI map. Its number, 2000, is the
            ' largest registered anywhere in this class.
            .RegisterMap("CONTENT_EX", "CONTENT_EX", GetType(String), 2000, "")
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Copies five global header values into this instance's fields inside one Try block. On an
    ''' exception, the fields assigned before the failing line keep their new values, the later ones
    ''' keep their old values, and the message is written to the log instead of reaching the caller.
    ''' </summary>
    Public Sub subSetGWParam()
        Try
            ' Header
            _TRX_DATE = gTRX_DATE
            ' The bank fields sit between the date and TAD_ID assignments, so if a read fails
            ' here, _TAD_ID is not updated and the CI maps would register the old value.
            _BANK_CODE = gBANK_CODE
            _BANK_ID = gBANK_ID
            ' _TAD_ID is the one field here that the map definitions above read, as the TAD_ID
            ' default in both CI maps.
            _TAD_ID = gTAD_ID
            _TRX_STEP = gTRX_STEP
        Catch ex As Exception
            ' The exception is logged under "Gateway" with the method name and only its message.
            ' No rethrow follows, so callers cannot tell that some fields may not have been
            ' updated.
            subWriteLog("Gateway", "subSetGWParam", ex.Message)
        End Try
    End Sub

End Class
