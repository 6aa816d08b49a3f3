' Moves transaction and letter records between the core banking side and the gateway, choosing for
' each flow whether to go through files or through direct processing. The constructor settles the
' two config file paths and fills every field-mapping table once. Public entry points then read
' the import and export type and style fields, plus gALLOW_PACKAGE and bWRITE_LOG, to pick which
' handler runs. Each handler receives the pair of DAL objects for its flow. Of the mapping tables,
' the two whose definitions appear here are the import map, from tag codes such as F3 to gateway
' column names, and the export map, which runs the other way.
Imports IBPSCommunication.clsDefineMap

Imports Common.Constants
Imports Common.CommonLib
Imports Common.CommonUsing

Imports LibCore2CI.DBMain
Imports DBTools
Imports DBTools.Databases
Imports System.ServiceProcess

Imports FBI.Cls_User
Imports Common.Cls_Utility
Imports FBI.MSG_DATA
Imports FBI.MSG_STATUS

Partial Public Class clsGWCITAD
    Private Const C_DATEFORMAT As String = "yyyyMMdd"
    ''' <summary>
    ''' A C_DATETIMEFORMAT string is 14 characters (four for the year, two each for month, day,
    ''' hour, minute and second), the same count registered for SD_TIME and CREATE_TIME below;
    ''' C_DATEFORMAT gives 8, as registered for TRX_DATE.
    ''' </summary>
    Private Const C_DATETIMEFORMAT As String = "yyyyMMddHHmmss"
    Private Const C_CONTENTFROMFILE As String = "ContentFromFile"
    Private Const C_CONTENTFROMFILELEN As Integer = 4000
    ''' <summary>
    ''' _sCIConfigFile and _sCIGWConfigFile hold the paths chosen in the constructor; an empty
    ''' argument there falls back to C_CICONFIGFILE or C_CIGWCONFIGFILE.
    ''' </summary>
    Dim _sCIConfigFile As String
    Dim _sCIGWConfigFile As String
    Public _CONVERT_INCOMING_UNICODE As String
    Public _CONVERT_OUTGOING_UNICODE As String
    Public _PATH_FILE_OUTGOING As String
    Public _PATH_FILE_OUTGOING_BACKUP As String
    Public _PATH_FILE_OUTGOING_RESPONSE As String

    Public _PATH_FILE_INCOMING As String
    Public _ALLOW_CHECK_ESIGN As Boolean
    Public _ALLOW_CHECK_MAC As Boolean
    Public _TRX_DATE As String
    Public _BANK_CODE As String
    Public _BANK_ID As String
    Public _TAD_ID As String
    Public _ALLOW_PASS_1_STEP As String
    Public _TRX_STEP As String

    Public _PATH_FILE_OUTGOING_APP As String
    Public _PATH_FILE_OUTGOING_APP_BACKUP As String
    Public _PATH_FILE_OUTGOING_APP_RESPONSE As String
    Public _PATH_FILE_OUTGOING_APP_ERR As String

    Public _PATH_FILE_OUTGOING_ERR As String
    ''' <summary>
    ''' When True, Core2CI_Auto, CI2Core and CIRecon2Core switch to their package branches, and
    ''' Core2CI_Auto then skips both the bank-code check and the send step.
    ''' </summary>
    Public gALLOW_PACKAGE As Boolean


    Public _PATH_LETTER_OUTGOING As String
    Public _PATH_LETTER_OUTGOING_BACKUP As String
    Public _PATH_LETTER_RESPONSE As String
    Public _PATH_LETTER_INCOMING As String
    Public _IMP_LETTER As String
    Public _PRIV_KEY As String


    ''' <summary>
    ''' _IMPORTTYPE and _IMPORTSTYLE steer Core2CI and Core2CI_Auto; _EXPORTTYPE and _EXPORTSTYLE
    ''' steer CI2Core, CIRecon2Core and ExportGateway, while UpdateResCodeCI2GW reads _IMPORTSTYLE.
    ''' </summary>
    Public _IMPORTTYPE As ImportExportType
    Public _EXPORTTYPE As ImportExportType
    Public _IMPORTSTYLE As ImportExportStyle
    Public _EXPORTSTYLE As ImportExportStyle
    Dim C_UNKNOWNFILENAME = "#unknown#"
    ''' <summary>
    ''' Filled by DefineMapIMPORT2GWTable and DefineMapGW2ExportTable, which the constructor calls
    ''' while the instance is built.
    ''' </summary>
    Dim _MapIMPORT2GWTable As New MapTable
    Dim _MapGWTable2EXPORT As New MapTable

    'Map GateWay<->CoreBank
    Dim _MapGW2CITable As New MapTable 'mapping from GateWay to CoreBanking1
    Dim _MapCOMPARE2GW As New MapTable
    Dim _MapGW2HV11D As New MapTable ' mapping from GateWay to CoreBanking2
    Dim _MapGW2LV11D As New MapTable
    Dim _MapGW2HHV11D As New MapTable
    Dim _MapGW2HLV11D As New MapTable

    ''' <summary>
    ''' Each DAL pair is passed together, the one without GW first and the GW one second: Core2Ci to
    ''' Core2CI and Core2CI_Auto, Ci2Core to CI2Core and package-mode CIRecon2Core, CiRecon2Core to
    ''' the other CIRecon2Core path, CiRescode2Core to UpdateResCodeCI2GW and CiExport2Core to
    ''' ExportGateway.
    ''' </summary>
    Dim _objDALCore2Ci As DAL
    Dim _objDALGWCore2Ci As DAL

    Dim _objDALCi2Core As DAL
    Dim _objDALGWCi2Core As DAL

    Dim _objDALCiRecon2Core As DAL
    Dim _objDALGWCiRecon2Core As DAL

    Dim _objDALCiRescode2Core As DAL
    Dim _objDALGWCiRescode2Core As DAL
    Dim _objDALCiExport2Core As DAL
    Dim _objDALGWCiExport2Core As DAL

    Dim _MapGWADD2CITable As New MapTable 'mapping from GateWay to CoreBanking1
    Dim _objDALCore2Ci_Letter As DAL
    Dim _objDALGWCore2Ci_Letter As DAL

    Dim _objDALCi2Core_Letter As DAL
    Dim _objDALGWCi2Core_Letter As DAL
    Dim iBackDate As Integer = 3
    Dim flagImportSTP As Integer = 0


#Region "Incoming letter"

    ''' <summary>
    ''' Ordered list of 34 gateway column names. AUTHORIZED is the one name here that is not
    ''' registered in either map defined in this class, and the MAC column itself is not in the
    ''' list.
    ''' </summary>
    Dim _MACFORGW() As String = New String() {"TRX_TYPE", "SD_TIME", "RESPONSE_CODE", "SERIAL_NO", _
                                                                      "O_CI_CODE", "R_CI_CODE", "O_INDIRECT_CODE", "R_INDIRECT_CODE", "FEE_CI_CODE", _
                                                                      "TRX_DATE", "CURRENCY", "AMOUNT", "SD_NAME", "SD_ADDR", _
                                                                      "SD_ACCNT", "RV_NAME", "RV_ADDR", "RV_ACCNT", "CONTENT", _
                                                                      "OPERT1", "OPERT2", "RELATION_NO", "SD_IDENTIFY", "RV_IDENTIFY", "AUTHORIZED", "FEE_FLAG", _
                                                                      "REFERENCE", "TAX_CODE", "SD_CODE", "RV_CODE", "EX_E_SIGN", "APPR_ID", _
                                                                      "CREATE_TIME", "E_SIGN"}
    ''' <summary>
    ''' Keeps 24 of the names above in the same relative order, dropping SD_TIME, RESPONSE_CODE,
    ''' SERIAL_NO, AUTHORIZED, FEE_FLAG, TAX_CODE, EX_E_SIGN, APPR_ID, CREATE_TIME and E_SIGN.
    ''' </summary>
    Dim _MACFORGW_IMP() As String = New String() {"TRX_TYPE", "O_CI_CODE", "R_CI_CODE", "O_INDIRECT_CODE", "R_INDIRECT_CODE", "FEE_CI_CODE", _
                                                                      "TRX_DATE", "CURRENCY", "AMOUNT", "SD_NAME", "SD_ADDR", _
                                                                      "SD_ACCNT", "RV_NAME", "RV_ADDR", "RV_ACCNT", "CONTENT", _
                                                                     "OPERT1", "OPERT2", "RELATION_NO", "SD_IDENTIFY", "RV_IDENTIFY", "REFERENCE", "SD_CODE", "RV_CODE"}

    ''' <summary>
    ''' 22 column names for letter records: the letter's own header fields and LETTER_CONTENT, then
    ''' the fields suffixed _ORG, then the signing and approval fields.
    ''' </summary>
    Dim _MACFORLETTERGW() As String = New String() {"SD_TIME", "RESPONSE_CODE", "SERIAL_NO", "O_CI_CODE", "R_CI_CODE", _
                                          "TRX_DATE", "LETTER_CONTENT", "TRX_TYPE_ORG", "RELATION_NO_ORG", "O_CI_CODE_ORG", "R_CI_CODE_ORG", _
                                        "O_INDIRECT_ORG", "R_INDIRECT_ORG", "TRX_DATE_ORG", "SERIAL_NO_ORG", "CURRENCY_ORG", "AMOUNT_ORG", _
                                      "EX_E_SIGN", "APPR_ID", "APPR_TIME", "CREATE_TIME", "E_SIGN"}
    Dim _MapLetterGW2CITable As New MapTable

    ''' <summary>
    ''' 25 names. Compared with the letter list, it adds REPLY_CONTENT and the fields suffixed _LET,
    ''' and leaves out TRX_TYPE_ORG, O_INDIRECT_ORG and R_INDIRECT_ORG.
    ''' </summary>
    Dim _MACFORREPLYGW() As String = New String() {"SD_TIME", "RESPONSE_CODE", "SERIAL_NO", "O_CI_CODE", "R_CI_CODE", _
                                                   "TRX_DATE", "LETTER_CONTENT", "REPLY_CONTENT", "RELATION_NO_ORG", "O_CI_CODE_ORG", "R_CI_CODE_ORG", _
                                                 "TRX_DATE_ORG", "SERIAL_NO_ORG", "CURRENCY_ORG", "AMOUNT_ORG", _
                                               "O_CI_CODE_LET", "R_CI_CODE_LET", "TRX_DATE_LET", "SERIAL_NO_LET", "TRX_TYPE_LET", _
                                               "EX_E_SIGN", "APPR_ID", "APPR_TIME", "CREATE_TIME", "E_SIGN"}
    Dim _MapReplyGW2CITable As New MapTable
#End Region

    ''' <summary>
    ''' Config paths are settled first, then every map table is filled inside one Try. If any
    ''' DefineMap call throws, the calls after it are skipped and the failure is only logged. The
    ''' caller still gets an instance whose later maps stay as freshly created.
    ''' </summary>
    Sub New(Optional ByVal sCIConfigFile As String = "", Optional ByVal sCIGWConfigFile As String = "")
        Try
            If sCIConfigFile = "" Then
                _sCIConfigFile = C_CICONFIGFILE
            Else
                _sCIConfigFile = sCIConfigFile
            End If
            If sCIGWConfigFile = "" Then
                _sCIGWConfigFile = C_CIGWCONFIGFILE
            Else
                _sCIGWConfigFile = sCIGWConfigFile
            End If

            DefineMapCOMPARE2GWTable()
            DefineMapGW2ExportTable()
            DefineMapGW2HHV11DTable()
            DefineMapGW2HLV11DTable()
            DefineMapGW2HV11DTable()
            DefineMapGW2LV11DTable()
            DefineMapGW2CITable()

            DefineMapIMPORT2GWTable()

            DefineMapLetterGW2CITable()
            DefineMapReplyGW2CITable()
            DefineMapGWADD2CITable()
        Catch ex As Exception
            ' The log entry carries a label and the full exception text from ToString, which
            ' includes the stack trace.
            Dim aryTmp(1) As String
            aryTmp(0) = "clsGWCITAD Sub New Exception"
            aryTmp(1) = ex.ToString()
            subWriteLog(aryTmp)

        End Try
    End Sub

#Region "Export"
    ''' <summary>
    ''' Runs in two independent stages: an import stage picked by _IMPORTTYPE, then a send stage
    ''' picked by _IMPORTSTYLE alone. For example, with a non-file type and NewStyle21, the import
    ''' stage does nothing, because only OldStyle and IBPS1 import there, and only
    ''' subGateWayADD2CITAD runs.
    ''' </summary>
    Public Sub Core2CI()
        Try
            If _IMPORTTYPE = ImportExportType.FileBased Then
                subImportFileGateway(_objDALCore2Ci, _objDALGWCore2Ci)
            Else
                ' Or evaluates both comparisons; when the type is not FileBased, styles other than
                ' OldStyle and IBPS1 skip the import stage entirely.
                If _IMPORTSTYLE = ImportExportStyle.OldStyle Or _
                _IMPORTSTYLE = ImportExportStyle.IBPS1 Then
                    subProcessImPortTrx(_objDALCore2Ci, _objDALGWCore2Ci)
                End If
            End If
            ' The send stage ignores _IMPORTTYPE, so file-based imports are followed by the same
            ' NewStyle21 check.
            If _IMPORTSTYLE = ImportExportStyle.NewStyle21 Then
                If bWRITE_LOG Then
                    Dim aryTmp(0) As String
                    aryTmp(0) = " subGateWayADD2CITAD begin"
                    subWriteLog(aryTmp)
                End If

                subGateWayADD2CITAD(_objDALCore2Ci, _objDALGWCore2Ci)
                If bWRITE_LOG Then
                    Dim aryTmp(0) As String
                    aryTmp(0) = " subGateWayADD2CITAD end"
                    subWriteLog(aryTmp)
                End If
            Else
                If bWRITE_LOG Then
                    Dim aryTmp(0) As String
                    aryTmp(0) = "GateWay2CITAD begin"
                    subWriteLog(aryTmp)
                End If

                subGateWay2CITAD(_objDALCore2Ci, _objDALGWCore2Ci)
                If bWRITE_LOG Then
                    Dim aryTmp(0) As String
                    aryTmp(0) = "GateWay2CITAD end"
                    subWriteLog(aryTmp)
                End If
            End If
        Catch ex As Exception
            ' Callers get a plain Exception carrying only the original message; neither it nor the
            ' log line keeps the original exception type or stack trace.
            Dim strTmp(2) As String
            strTmp(0) = "Gateway"
            strTmp(1) = "Core2CI"
            strTmp(2) = ex.Message
            subWriteLog(strTmp)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' In package mode only the file-based import runs, with no send stage and no bank-code check.
    ''' Otherwise nothing happens unless the bank code passes the check below. After that it mirrors
    ''' Core2CI, but uses the _Auto file import and send handlers and has no NewStyle21 branch.
    ''' </summary>
    Public Sub Core2CI_Auto()
        Try
            If gALLOW_PACKAGE Then

                If _IMPORTTYPE = ImportExportType.FileBased Then
                    subImportFileGateway(_objDALCore2Ci, _objDALGWCore2Ci)
                End If
            Else
                ' gBANK_CODE decides here, not the _BANK_CODE field. VB's Or does not
                ' short-circuit, so all three Substring(2, 3) calls run even on the exact match. A
                ' code shorter than five characters therefore throws, and the Catch logs and
                ' rethrows it. Example: any code whose zero-based characters 2 to 4 read 903
                ' passes.
                If gBANK_CODE = "79614001" Or gBANK_CODE.Substring(2, 3) = "903" Or gBANK_CODE.Substring(2, 3) = "905" Or gBANK_CODE.Substring(2, 3) = "906" Then
                    If _IMPORTTYPE = ImportExportType.FileBased Then
                        subImportFileGateway_Auto(_objDALCore2Ci, _objDALGWCore2Ci)
                    Else
                        If _IMPORTSTYLE = ImportExportStyle.OldStyle Or _
                        _IMPORTSTYLE = ImportExportStyle.IBPS1 Then
                            subProcessImPortTrx(_objDALCore2Ci, _objDALGWCore2Ci)
                        End If
                    End If

                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "subGateWay2CITAD_Auto begin"
                        subWriteLog(aryTmp)
                    End If

                    subGateWay2CITAD_Auto(_objDALCore2Ci, _objDALGWCore2Ci)
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "subGateWay2CITAD_Auto end"
                        subWriteLog(aryTmp)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The log label says Core2CI, so entries from this method and from Core2CI share the
            ' same tag.
            Dim strTmp(2) As String
            strTmp(0) = "Gateway"
            strTmp(1) = "Core2CI"
            strTmp(2) = ex.Message
            subWriteLog(strTmp)
            Throw New Exception(ex.Message)
        End Try


    End Sub
#End Region


#Region "Import"
    ''' <summary>
    ''' Package mode runs Gateway2File only for file-based export and otherwise does nothing.
    ''' Outside package mode the handler depends on _EXPORTSTYLE alone, whatever _EXPORTTYPE is:
    ''' NewStyle21 gets CITAD_ADD2Gateway and every other style gets CITAD2Gateway.
    ''' </summary>
    Public Sub CI2Core()
        Try
            If gALLOW_PACKAGE Then
                If _EXPORTTYPE = ImportExportType.FileBased Then
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "GatewayTrxIn2File begin"
                        subWriteLog(aryTmp)
                    End If
                    Gateway2File(_objDALCi2Core, _objDALGWCi2Core)
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "GatewayTrxIn2File end"
                        subWriteLog(aryTmp)
                    End If
                Else
                    'Cac phien ban import truc tiep vao CSDL
                End If
            Else
                If _EXPORTSTYLE = ImportExportStyle.NewStyle21 Then
                    ' January 17, 2014: no reconciliation process
                    ' we still need to update response code back from Corebank to CI
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = " CITAD_ADD2Gateway begin"
                        subWriteLog(aryTmp)
                    End If
                    CITAD_ADD2Gateway(_objDALCi2Core, _objDALGWCi2Core)

                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = " CITAD_ADD2Gateway end"
                        subWriteLog(aryTmp)
                    End If
                Else
                    ' January 17, 2014: no reconciliation process
                    ' we still need to update response code back from Corebank to CI
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "CITAD2Gateway begin"
                        subWriteLog(aryTmp)
                    End If
                    CITAD2Gateway(_objDALCi2Core, _objDALGWCi2Core)

                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "CITAD2Gateway end"
                        subWriteLog(aryTmp)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Unlike Core2CI, the exception is logged and not rethrown, so the caller cannot tell
            ' that this run failed.
            Dim strTmp(2) As String
            strTmp(0) = "Gateway"
            strTmp(1) = "CI2Core"
            strTmp(2) = ex.Message
            subWriteLog(strTmp)
        End Try
    End Sub

    ''' <summary>
    ''' Package mode uses the _objDALCi2Core pair, while the other path uses the _objDALCiRecon2Core
    ''' pair. All steps share one Try, so an exception in any step skips every step after it and is
    ''' only logged.
    ''' </summary>
    Public Sub CIRecon2Core()
        Try
            If gALLOW_PACKAGE Then
                If _EXPORTTYPE = ImportExportType.FileBased Then
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2HV11DFile begin"
                        subWriteLog(aryTmp)
                    End If
                    Gateway2HV11DFile(_objDALCi2Core, _objDALGWCi2Core)
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2HV11DFile end"
                        subWriteLog(aryTmp)
                    End If

                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2LV11DFile begin"
                        subWriteLog(aryTmp)
                    End If
                    Gateway2LV11DFile(_objDALCi2Core, _objDALGWCi2Core)
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2LV11DFile end"
                        subWriteLog(aryTmp)
                    End If

                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2HHV11DFile begin"
                        subWriteLog(aryTmp)
                    End If
                    Gateway2HHV11DFile(_objDALCi2Core, _objDALGWCi2Core)
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2HHV11DFile end"
                        subWriteLog(aryTmp)
                    End If

                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2HLV11DFile begin"
                        subWriteLog(aryTmp)
                    End If

                    Gateway2HLV11DFile(_objDALCi2Core, _objDALGWCi2Core)
                    If bWRITE_LOG Then
                        Dim aryTmp(0) As String
                        aryTmp(0) = "Gateway2HLV11DFile end"
                        subWriteLog(aryTmp)
                    End If
                Else
                    'Cac phien ban import truc tiep vao CSDL
                End If
            Else
                ' Respone from Corebank
                ' to Gateway
                ' deal with response message

                CITADHVRecon2Gateway(_objDALCiRecon2Core, _objDALGWCiRecon2Core) ' <---- CI.TRF_STG3 = FT.IBPS_INT_STG3
                ' The four recon calls run unconditionally, in HV, LV, HHV, HLV order, before any
                ' Gateway2 step, whatever the export type or style.
                CITADLVRecon2Gateway(_objDALCiRecon2Core, _objDALGWCiRecon2Core) ' <---- CI.TRF_STG3 = FT.IBPS_INT_STG3
                CITADHHVRecon2Gateway(_objDALCiRecon2Core, _objDALGWCiRecon2Core) ' <---- CI.TRF_STG3 = FT.IBPS_INT_STG3
                CITADHLVRecon2Gateway(_objDALCiRecon2Core, _objDALGWCiRecon2Core) ' <---- CI.TRF_STG3 = FT.IBPS_INT_STG3

                ' Response from Gateway
                ' deal with request message
                If _EXPORTTYPE = ImportExportType.FileBased Then
                    Gateway2HV11DFile(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                    Gateway2LV11DFile(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                    Gateway2HHV11DFile(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                    Gateway2HLV11DFile(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                Else
                    If _EXPORTSTYLE = ImportExportStyle.OldStyle Or _
                        _EXPORTSTYLE = ImportExportStyle.IBPS1 Then
                        Gateway2HV11D(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                        Gateway2LV11D(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                        Gateway2HHV11D(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                        Gateway2HLV11D(_objDALCiRecon2Core, _objDALGWCiRecon2Core)
                    Else
                        'Cac phien ban import truc tiep vao CSDL
                    End If
                End If
            End If
        Catch ex As Exception
            Dim strTmp(2) As String
            strTmp(0) = "Gateway"
            strTmp(1) = "CIRecon2Core"
            strTmp(2) = ex.Message
            subWriteLog(strTmp)
        End Try
    End Sub
#End Region

#Region "ResCode & Export"

    ''' <summary>
    ''' Has no Try, so an exception from RescodeCI2GW reaches the caller and the response-file step
    ''' is skipped.
    ''' </summary>
    Public Sub UpdateResCodeCI2GW()
        If bWRITE_LOG Then
            Dim aryTmp(0) As String
            aryTmp(0) = "RescodeCI2GW begin"
            subWriteLog(aryTmp)
        End If
        RescodeCI2GW(_objDALCiRescode2Core, _objDALGWCiRescode2Core)
        If bWRITE_LOG Then
            Dim aryTmp(0) As String
            aryTmp(0) = "RescodeCI2GW end"
            subWriteLog(aryTmp)
        End If
        ' Checks _IMPORTSTYLE, not _EXPORTSTYLE. The response file is written only for NewStyle21
        ' or NewStyle, and only after the response codes have been updated.
        If Me._IMPORTSTYLE = ImportExportStyle.NewStyle21 Or Me._IMPORTSTYLE = ImportExportStyle.NewStyle Then
            Gateway2ResponseFile(_objDALCiRescode2Core, _objDALGWCiRescode2Core)
        End If

    End Sub

    ''' <summary>
    ''' FileBased exports through Gateway2File; otherwise only OldStyle and IBPS1 export, and other
    ''' styles do nothing. There is no Try here, so failures propagate to the caller.
    ''' </summary>
    Public Sub ExportGateway()
        If _EXPORTTYPE = ImportExportType.FileBased Then
            Gateway2File(_objDALCiExport2Core, _objDALGWCiExport2Core)
        Else
            If _EXPORTSTYLE = ImportExportStyle.OldStyle Or _
                        _EXPORTSTYLE = ImportExportStyle.IBPS1 Then
                Gateway2Export(_objDALCiExport2Core, _objDALGWCiExport2Core)
            Else
                'Cac phien ban import truc tiep vao CSDL
            End If
        End If


    End Sub

#End Region

#Region "DefineMap"

    ''' <summary>
    ''' Pairs tag codes from the import side, such as F3 and F6, with gateway column names. The
    ''' fourth argument matches the date formats above: 14 for SD_TIME and CREATE_TIME, and 8 for
    ''' TRX_DATE.
    ''' </summary>
    Private Sub DefineMapIMPORT2GWTable()
        With _MapIMPORT2GWTable
            .RegisterMap("F3", "TRX_TYPE", GetType(String), 6, "")
            .RegisterMap("F6", "SD_TIME", GetType(String), 14, "")
            .RegisterMap("F10", "RESPONSE_CODE", GetType(String), 4, "")
            .RegisterMap("F11", "SERIAL_NO", GetType(String), 8, "")
            .RegisterMap("F21", "O_CI_CODE", GetType(String), 12, "")
            .RegisterMap("F22", "R_CI_CODE", GetType(String), 12, "")
            .RegisterMap("F7", "O_INDIRECT_CODE", GetType(String), 12, "")
            .RegisterMap("F19", "R_INDIRECT_CODE", GetType(String), 12, "")
            .RegisterMap("F175", "FEE_CI_CODE", GetType(String), 12, "")
            .RegisterMap("F12", "TRX_DATE", GetType(String), 8, "")
            .RegisterMap("F26", "CURRENCY", GetType(String), 3, "")
            .RegisterMap("F27", "AMOUNT", GetType(String), 22, "")
            .RegisterMap("F28", "SD_NAME", GetType(String), 70, "")
            .RegisterMap("F29", "SD_ADDR", GetType(String), 100, "")
            .RegisterMap("F30", "SD_ACCNT", GetType(String), 25, "")
            .RegisterMap("F31", "RV_NAME", GetType(String), 70, "")
            .RegisterMap("F32", "RV_ADDR", GetType(String), 100, "")
            .RegisterMap("F33", "RV_ACCNT", GetType(String), 25, "")
            .RegisterMap("F34", "CONTENT", GetType(String), 210, "")
            .RegisterMap("F36", "OPERT1", GetType(String), 2, "")
            ' OPERT2 is the one tag-coded entry with a nonempty last argument, "100"; the export
            ' map registers it with "" instead.
            .RegisterMap("F37", "OPERT2", GetType(String), 3, "100")
            .RegisterMap("F110", "RELATION_NO", GetType(String), 40, "")
            .RegisterMap("F176", "SD_IDENTIFY", GetType(String), 25, "")
            .RegisterMap("F177", "RV_IDENTIFY", GetType(String), 25, "")
            .RegisterMap("F178", "FEE_FLAG", GetType(String), 1, "")
            .RegisterMap("F179", "REFERENCE", GetType(String), 100, "")
            .RegisterMap("F180", "TAX_CODE", GetType(String), 25, "")
            .RegisterMap("F181", "SD_CODE", GetType(String), 20, "")
            .RegisterMap("F182", "RV_CODE", GetType(String), 20, "")
            .RegisterMap("F17", "EX_E_SIGN", GetType(String), 200, "")
            ' CONFIRM_ID has no counterpart in DefineMapGW2ExportTable.
            .RegisterMap("F184", "CONFIRM_ID", GetType(String), 16, "")
            .RegisterMap("F15", "APPR_ID", GetType(String), 16, "")
            .RegisterMap("F185", "CREATE_TIME", GetType(String), 14, "")
            .RegisterMap("F187", "MAC", GetType(String), 28, "")
            .RegisterMap("F200", "E_SIGN", GetType(String), 200, "")

            ' The entries keyed "1" and "2" carry no tag code and give fixed last arguments ("00",
            ' "0", "0000") or DBNull.Value. Four entries share the key "2" and differ only in
            ' their target column.
            .RegisterMap("1", "CHECK_CODE", GetType(String), 2, "00")
            .RegisterMap("2", "CREATE_FILE_RESULT_FLAG", GetType(String), 1, "0")
            .RegisterMap("2", "FILE_NAME_RESULT", GetType(String), 25, DBNull.Value)
            .RegisterMap("2", "FILE_NAME", GetType(String), 25, DBNull.Value)
            .RegisterMap("2", "TYPE_FLAG", GetType(String), 1, "0")
            .RegisterMap("2", "ERR_STATUS", GetType(String), 4, "0000")

            ' This entry reverses the usual order, with "IMPORT" as the key and "1" as the column.
            .RegisterMap("IMPORT", "1", GetType(String), 1, "0")

        End With
    End Sub

    ''' <summary>
    ''' Mirrors the import map: each gateway column points back to the same tag with the same fourth
    ''' argument. CONFIRM_ID and the keyed "1" and "2" entries are left out.
    ''' </summary>
    Private Sub DefineMapGW2ExportTable()
        With _MapGWTable2EXPORT
            .RegisterMap("TRX_TYPE", "F3", GetType(String), 6, "")
            .RegisterMap("SD_TIME", "F6", GetType(String), 14, "")
            .RegisterMap("RESPONSE_CODE", "F10", GetType(String), 4, "")
            .RegisterMap("SERIAL_NO", "F11", GetType(String), 8, "")
            .RegisterMap("O_CI_CODE", "F21", GetType(String), 12, "")
            .RegisterMap("R_CI_CODE", "F22", GetType(String), 12, "")
            .RegisterMap("O_INDIRECT_CODE", "F7", GetType(String), 12, "")
            .RegisterMap("R_INDIRECT_CODE", "F19", GetType(String), 12, "")

            .RegisterMap("FEE_CI_CODE", "F175", GetType(String), 12, "")
            .RegisterMap("TRX_DATE", "F12", GetType(String), 8, "")
            .RegisterMap("CURRENCY", "F26", GetType(String), 3, "")
            .RegisterMap("AMOUNT", "F27", GetType(String), 22, "")
            .RegisterMap("SD_NAME", "F28", GetType(String), 70, "")
            .RegisterMap("SD_ADDR", "F29", GetType(String), 100, "")
            .RegisterMap("SD_ACCNT", "F30", GetType(String), 25, "")
            .RegisterMap("RV_NAME", "F31", GetType(String), 70, "")
            .RegisterMap("RV_ADDR", "F32", GetType(String), 100, "")
            .RegisterMap("RV_ACCNT", "F33", GetType(String), 25, "")
            .RegisterMap("CONTENT", "F34", GetType(String), 210, "")
            .RegisterMap("OPERT1", "F36", GetType(String), 2, "")
            .RegisterMap("OPERT2", "F37", GetType(String), 3, "")
            .RegisterMap("RELATION_NO", "F110", GetType(String), 40, "")
            .RegisterMap("SD_IDENTIFY", "F176", GetType(String), 25, "")
            .RegisterMap("RV_IDENTIFY", "F177", GetType(String), 25, "")
            .RegisterMap("FEE_FLAG", "F178", GetType(String), 1, "")
            .RegisterMap("REFERENCE", "F179", GetType(String), 100, "")
            .RegisterMap("TAX_CODE", "F180", GetType(String), 25, "")
            .RegisterMap("SD_CODE", "F181", GetType(String), 20, "")
            .RegisterMap("RV_CODE", "F182", GetType(String), 20, "")
            .RegisterMap("EX_E_SIGN", "F17", GetType(String), 200, "")
            .RegisterMap("APPR_ID", "F15", GetType(String), 16, "")
            .RegisterMap("CREATE_TIME", "F185", GetType(String), 14, "")
            .RegisterMap("MAC", "F187", GetType(String), 28, "")
            .RegisterMap("E_SIGN", "F200", GetType(String), 200, "")
            ' The only fixed entry in this map, registering IN_OUT under key "1" with last
            ' argument "1".
            .RegisterMap("1", "IN_OUT", GetType(String), 1, "1")
        End With
    End Sub
#End Region

End Class
