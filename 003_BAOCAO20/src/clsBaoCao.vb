' Builds Crystal Reports documents from report files in a BAOCAO folder resolved through the
' current page's Server.MapPath, binding rows from a DataSet's first table or from an ArrayList.
' Each method loads the file, binds the report's first table, then applies parameters whose names
' and values come as two arrays paired by index. The two MainSub variants also look for subreport
' objects, bind the named subreport's first table and set that subreport's parameters through the
' main report. The open document is returned to the caller to view or export and close, while on
' any exception it is closed and disposed before the exception is rethrown.
Imports CrystalDecisions.CrystalReports.Engine

Public Class clsBaoCao
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns a single report bound to oDS.Tables(0); DSTenParameter holds parameter names and
    ''' DSGiaTriParameter the values at the same indexes.
    ''' </summary>
    Public Function fcnReportFromDataSet(ByVal strFileReport As String, ByVal oDS As DataSet, Optional ByVal DSTenParameter As Object = Nothing, Optional ByVal DSGiaTriParameter As Object = Nothing) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim oReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim iIndex As Integer
        Dim oParam As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim oParams As CrystalDecisions.Shared.ParameterValues
        Try
            ' The path is mapped before the blank check, so a blank name still gets a path, but
            ' Load is skipped and later steps act on a document with no report loaded.
            Dim path As String = Server.MapPath("BAOCAO\" & strFileReport)
            If Trim(strFileReport) <> "" Then
                oReport.Load(path)
            End If
            If Not oDS Is Nothing Then
                ' Only the first DataTable is bound, to the report's first table; any other tables
                ' in the DataSet are ignored.
                oReport.Database.Tables(0).SetDataSource(oDS.Tables(0))
            End If
            ' The loop bound comes from the names array only, so the values array needs at least
            ' as many elements; for example names {"A","B"} give UBound 1, so indexes 0 and 1 are
            ' read from both arrays.
            If Not (DSTenParameter Is Nothing) Then
                With oReport.DataDefinition
                    For iIndex = 0 To UBound(DSTenParameter)
                        ' A new ParameterValues is built on each pass, so each field gets exactly
                        ' one discrete value and no value from an earlier field carries over.
                        oParam = New CrystalDecisions.Shared.ParameterDiscreteValue()
                        oParams = New CrystalDecisions.Shared.ParameterValues()
                        oParam.Value = DSGiaTriParameter(iIndex)
                        oParams.Add(oParam)
                        ' Field lookup is by name, so each name must exist in the loaded report
                        ' file.
                        .ParameterFields(DSTenParameter(iIndex)).ApplyCurrentValues(oParams)
                    Next
                End With
            End If
            Return oReport
        Catch objError As Exception
            ' The document is released only on failure; on success the caller owns it and must
            ' close it.
            oReport.Close()
            oReport.Dispose()
            Throw objError
        End Try
    End Function
    ''' <summary>
    ''' Same steps as the DataSet version, except that the first report table is bound to an
    ''' ArrayList of objects.
    ''' </summary>
    Public Function fcnReportFromObject(ByVal strFileReport As String, ByVal oList As ArrayList, Optional ByVal DSTenParameter As Object = Nothing, Optional ByVal DSGiaTriParameter As Object = Nothing) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim oReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim iIndex As Integer
        Dim oParam As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim oParams As CrystalDecisions.Shared.ParameterValues
        Try
            Dim path As String = Server.MapPath("BAOCAO\" & strFileReport)
            If Trim(strFileReport) <> "" Then
                oReport.Load(path)
            End If
            If Not oList Is Nothing Then
                ' The list is handed to the engine as a collection of objects, and it reads their
                ' values for the report's fields.
                oReport.Database.Tables(0).SetDataSource(oList)
            End If
            If Not (DSTenParameter Is Nothing) Then
                With oReport.DataDefinition
                    For iIndex = 0 To UBound(DSTenParameter)
                        oParam = New CrystalDecisions.Shared.ParameterDiscreteValue()
                        oParams = New CrystalDecisions.Shared.ParameterValues()
                        oParam.Value = DSGiaTriParameter(iIndex)
                        oParams.Add(oParam)
                        .ParameterFields(DSTenParameter(iIndex)).ApplyCurrentValues(oParams)
                    Next
                End With
            End If
            Return oReport
        Catch objError As Exception
            oReport.Close()
            oReport.Dispose()
            Throw objError
        End Try
    End Function
    ''' <summary>
    ''' Main report data and parameters are applied first, then the subreport named strSubReportName
    ''' is bound to dstSubData.Tables(0) and given its own parameter arrays.
    ''' </summary>
    Public Function fcnReport_MainSub_FromDataSet(ByVal strMainReportName As String, ByVal strSubReportName As String, ByVal dstMainData As DataSet, ByVal dstSubData As DataSet, Optional ByVal DSTenParameter As Object = Nothing, Optional ByVal DSGiaTriParameter As Object = Nothing, Optional ByVal DSTenSubParameter As Object = Nothing, Optional ByVal DSGiaTriSubParameter As Object = Nothing) As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Dim oReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim iIndex As Integer
        Dim oParam As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim oParams As CrystalDecisions.Shared.ParameterValues
        Try
            Dim path As String = Server.MapPath("BAOCAO\" & strMainReportName)
            If Trim(strMainReportName) <> "" Then
                oReport.Load(path)
            End If
            ' Unlike the single-report methods, there is no Nothing check here, so dstMainData
            ' must hold at least one table.
            oReport.Database.Tables(0).SetDataSource(dstMainData.Tables(0))
            If Not (DSTenParameter Is Nothing) Then
                'Set noi dung tham so cho bao cao
                With oReport.DataDefinition
                    For iIndex = 0 To UBound(DSTenParameter)
                        oParam = New CrystalDecisions.Shared.ParameterDiscreteValue()
                        oParams = New CrystalDecisions.Shared.ParameterValues()
                        oParam.Value = DSGiaTriParameter(iIndex)
                        oParams.Add(oParam)
                        .ParameterFields(DSTenParameter(iIndex)).ApplyCurrentValues(oParams)

                    Next
                End With
            End If
            'Bao bao con
            Dim oSection As CrystalDecisions.CrystalReports.Engine.Section
            With oReport
                ' Every object in every section is checked; if the report has no subreport object,
                ' the sub data and sub parameters are never applied.
                For Each oSection In .ReportDefinition.Sections
                    Dim oReportObject As CrystalDecisions.CrystalReports.Engine.ReportObject
                    For Each oReportObject In oSection.ReportObjects
                        If oReportObject.Kind = CrystalDecisions.[Shared].ReportObjectKind.SubreportObject Then
                            ' The subreport is opened by the given name, not by the found object's
                            ' own name, so with two subreport objects the same named subreport is
                            ' opened and bound twice.
                            Dim oSubReportObject As CrystalDecisions.CrystalReports.Engine.ReportDocument = oReport.OpenSubreport(strSubReportName)

                            Dim Sub_table As CrystalDecisions.CrystalReports.Engine.Table = oSubReportObject.Database.Tables(0)

                            ' The subreport's first table takes the first DataTable of dstSubData,
                            ' so that DataSet must not be Nothing whenever a subreport object
                            ' exists.
                            Sub_table.SetDataSource(dstSubData.Tables(0))
                            'Set noi dung tham so cho bao cao
                            If Not (DSTenSubParameter Is Nothing) Then
                                With oReport.DataDefinition
                                    ' The same index pairing as for main parameters applies to the
                                    ' sub name and value arrays.
                                    For iIndex = 0 To UBound(DSTenSubParameter)
                                        oParam = New CrystalDecisions.Shared.ParameterDiscreteValue()
                                        oParams = New CrystalDecisions.Shared.ParameterValues()
                                        oParam.Value = DSGiaTriSubParameter(iIndex)
                                        oParams.Add(oParam)
                                        ' The two-argument ParameterFields lookup picks the
                                        ' parameter inside the named subreport, which is why it
                                        ' goes through the main report's DataDefinition.
                                        .ParameterFields(DSTenSubParameter(iIndex), strSubReportName).ApplyCurrentValues(oParams)
                                    Next
                                End With
                            End If
                        End If
                    Next
                Next
            End With
            ' The returned document carries the bound subreport along with the main report.
            Return oReport
        Catch objError As Exception
            oReport.Close()
            oReport.Dispose()
            Throw objError
        End Try
    End Function
    ''' <summary>
    ''' ArrayList counterpart of the DataSet main/sub builder: oMainList feeds the main report and
    ''' oSubList the named subreport.
    ''' </summary>
    Public Function fcnReport_MainSub_FromObject(ByVal strMainReportName As String, ByVal strSubReportName As String, ByVal oMainList As ArrayList, ByVal oSubList As ArrayList, Optional ByVal DSTenParameter As Object = Nothing, Optional ByVal DSGiaTriParameter As Object = Nothing, Optional ByVal DSTenSubParameter As Object = Nothing, Optional ByVal DSGiaTriSubParameter As Object = Nothing) As CrystalDecisions.CrystalReports.Engine.ReportDocument

        Dim oReport As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim iIndex As Integer
        Dim oParam As CrystalDecisions.Shared.ParameterDiscreteValue
        Dim oParams As CrystalDecisions.Shared.ParameterValues
        Try
            Dim path As String = Server.MapPath("BAOCAO\" & strMainReportName)
            If Trim(strMainReportName) <> "" Then
                oReport.Load(path)
            End If
            ' oMainList is bound with no Nothing check, so the caller must always supply a list.
            oReport.Database.Tables(0).SetDataSource(oMainList)
            If Not (DSTenParameter Is Nothing) Then
                'Set noi dung tham so cho bao cao
                With oReport.DataDefinition
                    For iIndex = 0 To UBound(DSTenParameter)
                        oParam = New CrystalDecisions.Shared.ParameterDiscreteValue()
                        oParams = New CrystalDecisions.Shared.ParameterValues()
                        oParam.Value = DSGiaTriParameter(iIndex)
                        oParams.Add(oParam)
                        .ParameterFields(DSTenParameter(iIndex)).ApplyCurrentValues(oParams)
                    Next
                End With
            End If
            'Bao bao con
            Dim oSection As CrystalDecisions.CrystalReports.Engine.Section
            With oReport
                For Each oSection In .ReportDefinition.Sections
                    Dim oReportObject As CrystalDecisions.CrystalReports.Engine.ReportObject
                    For Each oReportObject In oSection.ReportObjects
                        ' Only subreport objects trigger the binding below; every other kind of
                        ' report object is skipped.
                        If oReportObject.Kind = CrystalDecisions.[Shared].ReportObjectKind.SubreportObject Then
                            ' Open the subreport object.
                            Dim oSubReportObject As CrystalDecisions.CrystalReports.Engine.ReportDocument = oReport.OpenSubreport(strSubReportName)
                            ' get the table is currently used by the subreport object.
                            Dim Sub_table As CrystalDecisions.CrystalReports.Engine.Table = oSubReportObject.Database.Tables(0)
                            ' The same oSubList is bound on every pass through this branch, so
                            ' several subreport objects all receive the same rows.
                            Sub_table.SetDataSource(oSubList)
                            'Truyen tham so vao bao cao con, Neu xuat hien loi can THAY TEN BAO CAO CON
                            If Not (DSTenSubParameter Is Nothing) Then
                                With oReport.DataDefinition
                                    For iIndex = 0 To UBound(DSTenSubParameter)
                                        oParam = New CrystalDecisions.Shared.ParameterDiscreteValue()
                                        oParams = New CrystalDecisions.Shared.ParameterValues()
                                        oParam.Value = DSGiaTriSubParameter(iIndex)
                                        oParams.Add(oParam)
                                        ' Each sub parameter name must exist in the subreport
                                        ' named strSubReportName, or this lookup fails and the
                                        ' Catch disposes the report.
                                        .ParameterFields(DSTenSubParameter(iIndex), strSubReportName).ApplyCurrentValues(oParams)
                                    Next
                                End With
                            End If
                        End If
                    Next
                Next
            End With
            ' The caller gets the loaded document with data and parameters already applied and
            ' must close it after use.
            Return oReport
        Catch objError As Exception
            oReport.Close()
            oReport.Dispose()
            Throw objError
        End Try
    End Function
End Class
