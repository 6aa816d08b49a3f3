' Provides a search dialog that finds rows in the message grids of a parent frmCommunication or
' builds a filter for its received-file list. On load, subForm_Load fills the transaction-type
' combo from gDtService_List and the file-type combo from tblFile_info, and puts an ALL entry at
' the top of each. The combo selection handlers keep TRX_TYPE and sFILE_TYPE up to date. The Query
' button runs subSearch, which chooses its target from whichever parent control accepts focus.
' formParent must be assigned before a query runs, because subSearch reads and changes the
' parent's grids directly.
Imports Common
Imports Common.CommonUsing

Public Class FrmSearch
    Public MSG_KEY As String = ""
    ''' <summary>
    ''' Holds the selected transaction type. The value "ALL" turns off the type criterion in
    ''' subSearch; any other value, including the initial empty string, turns it on.
    ''' </summary>
    Public TRX_TYPE As String = ""
    Public SERIAL_NO As String = ""
    Public formParent As frmCommunication
    ''' <summary>
    ''' Last search target: "00" is the waiting-queue grid, "01" the result grid and "02" the
    ''' received-file list. It keeps its previous value when no parent control takes focus.
    ''' </summary>
    Public sType As String
    Private arrRow() As DataRow
    Private dtTRX_TYPE As System.Data.DataTable
    Public iIndex As Integer
    ''' <summary>
    ''' File-name prefix chosen in cboFileType; "ALL", after trimming, means no prefix filter.
    ''' </summary>
    Private sFILE_TYPE As String = "ALL"
    Public Sub subForm_Load()
        dtTRX_TYPE = New DataTable
        ' Only services with a non-null TUX_SERV are offered, ordered by TRX_TYPE.
        arrRow = gDtService_List.Select("TUX_SERV not IS NULL", "TRX_TYPE ASC")
        ' Clone copies the schema without any rows, so the ALL row can be added first and the
        ' filtered rows copied after it through ItemArray.
        dtTRX_TYPE = gDtService_List.Clone
        Dim rowNew As DataRow
        rowNew = dtTRX_TYPE.NewRow
        rowNew.Item("TRX_TYPE") = "ALL"
        rowNew.Item("NAME_E") = "ALL"
        rowNew.Item("NAME_V") = "Tất cả"
        dtTRX_TYPE.Rows.Add(rowNew)
        For i As Integer = 0 To arrRow.Length - 1
            rowNew = dtTRX_TYPE.NewRow
            rowNew.ItemArray = arrRow(i).ItemArray
            dtTRX_TYPE.Rows.Add(rowNew)
        Next
        If CommonUsing.gLang = "EN" Then
            cboTRX_TYPE.DisplayMember = "NAME_E"
        Else
            cboTRX_TYPE.DisplayMember = "NAME_V"
        End If
        ' Binding after the rows are added makes the first row, ALL, the initial selection.
        cboTRX_TYPE.DataSource = dtTRX_TYPE

        Dim dal As New DBTools.DAL("SQL")
        dal.DBType = DBType
        dal.ServerName = DBServerName
        dal.DatabaseName = DBDatabaseName
        dal.UserName = DBUserName
        dal.Password = DBPassword
        ' Connection settings come from the shared CommonUsing values, and the connection is
        ' closed and disposed right after the single query.
        If Not dal.isConnected Then dal.Connect()
        Dim strSQL As String
        If CommonUsing.DBType = "SQL" Then
            ' TOP 1 yields one synthetic ALL row with sort_no 0, so ORDER BY sort_no keeps it
            ' ahead of the real file rows. If tblFile_info is empty, no ALL row is produced
            ' either.
            strSQL = "SELECT TOP 1 'ALL ' as file_name,'ALL ' as file_type, N'Tất cả ' as Description_V,N'ALL ' as Description_E, 0 as sort_no FROM tblFile_info "
            strSQL = strSQL + " UNION "
            strSQL = strSQL + "SELECT  DISTINCT file_name, file_type, file_name+' '+Description_V as Description_V,file_name+' '+Description_E as Description_E, 1 as sort_no FROM tblFile_info ORDER BY sort_no, file_name"
        Else
            ' Same query for the other database type: rownum=1 limits the synthetic row to one,
            ' and || concatenates where the SQL branch uses +.
            strSQL = "SELECT  'ALL ' as file_name,'ALL ' as file_type, 'Tất cả ' as Description_V, 'ALL ' as Description_E, 0 as sort_no FROM tblFile_info WHERE rownum=1"
            strSQL = strSQL + " UNION "
            strSQL = strSQL + "SELECT  DISTINCT file_name, file_type, file_name ||' '|| Description_V as Description_V,file_name ||' '||Description_E as Description_E, 1 as sort_no FROM tblFile_info ORDER BY sort_no, file_name"
        End If

        Dim dt As DataTable = dal.ExecQuery(strSQL, "tbl")
        dal.Disconnect()
        dal.Dispose()
        If CommonUsing.gLang = "EN" Then
            cboFileType.DisplayMember = "Description_E"
        Else
            cboFileType.DisplayMember = "Description_V"
        End If
        ' file_name is the value later compared with the first six characters of TRX_FILE_NAME.
        cboFileType.ValueMember = "file_name"
        cboFileType.DataSource = dt
    End Sub
    ''' <summary>
    ''' For the two grids, selects cell 0 of the first row that matches every non-empty criterion
    ''' and stops there. For the file list, it hands a filter fragment to the parent instead.
    ''' </summary>
    Public Sub subSearch()
        Dim blnIsMSG_KEY As Boolean = False
        Dim blnIsSERIAL_NO As Boolean = False
        Dim blnIsTRX_TYPE As Boolean = False
        Dim i As Integer
        Dim sMSG_KEY As String = ""
        Dim sSERIAL_NO As String = ""
        Dim sTRX_TYPE As String = ""

        ' The inputs are trimmed and upper-cased, the same way the grid values are. TRX_TYPE is
        ' compared as stored, so only an upper-case type can match.
        MSG_KEY = txtMSG_KEY.Text.Trim.ToUpper
        SERIAL_NO = txtSerial_No.Text.Trim.ToUpper

        ' Each Focus call tries to move input focus and returns whether it succeeded. Later checks
        ' overwrite earlier ones, so if more than one succeeds, the last one wins.
        If formParent.tabWaiting.Focus() Then
            sType = "00"
        End If
        If formParent.tabResult.Focus() Then
            sType = "01"
        End If
        If formParent.tclReceiveData.Focus() Then
            sType = "02"
        End If

        If MSG_KEY <> "" Then blnIsMSG_KEY = True Else blnIsMSG_KEY = False
        If SERIAL_NO <> "" Then blnIsSERIAL_NO = True Else blnIsSERIAL_NO = False
        ' Example: MSG_KEY "AB12", SERIAL_NO empty and TRX_TYPE "ALL" leave only blnIsMSG_KEY
        ' true. The loop then compares column 0 alone and selects the first row whose key is AB12.
        If TRX_TYPE <> "ALL" Then blnIsTRX_TYPE = True Else blnIsTRX_TYPE = False
        If sType <> "02" Then
            If sType = "00" Then


                ' Column 0 holds the message key, column 1 the serial number and the TRX_TYPE
                ' column the type. Every such cell must hold a value, since ToString is called on
                ' it directly.
                For i = 0 To formParent.dgvMsgQueue.RowCount - 1
                    sMSG_KEY = formParent.dgvMsgQueue.Rows(i).Cells(0).Value.ToString.Trim.ToUpper
                    sSERIAL_NO = formParent.dgvMsgQueue.Rows(i).Cells(1).Value.ToString.Trim.ToUpper
                    sTRX_TYPE = formParent.dgvMsgQueue.Rows(i).Cells("TRX_TYPE").Value.ToString.Trim.ToUpper
                    If blnIsTRX_TYPE Then
                        Select Case True
                            Case blnIsMSG_KEY And blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY And sSERIAL_NO = SERIAL_NO And TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case blnIsMSG_KEY And Not blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY And TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case Not blnIsMSG_KEY And blnIsSERIAL_NO
                                If SERIAL_NO = sSERIAL_NO And TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case Not blnIsMSG_KEY And Not blnIsSERIAL_NO
                                If TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                        End Select
                    Else
                        ' With no type criterion there is no branch for an empty key and an empty
                        ' serial, so a search with all three criteria empty selects nothing.
                        Select Case True
                            Case blnIsMSG_KEY And blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY And sSERIAL_NO = SERIAL_NO Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case blnIsMSG_KEY And Not blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case Not blnIsMSG_KEY And blnIsSERIAL_NO
                                If SERIAL_NO = sSERIAL_NO Then
                                    formParent.dgvMsgQueue.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                        End Select
                    End If
                Next
            Else
                ' Any sType other than "00" and "02" searches the result grid, whose type column
                ' is named TRX_TYPE1.
                For i = 0 To formParent.dgvMsgResult.RowCount - 1
                    sMSG_KEY = formParent.dgvMsgResult.Rows(i).Cells(0).Value.ToString.Trim.ToUpper
                    sSERIAL_NO = formParent.dgvMsgResult.Rows(i).Cells(1).Value.ToString.Trim.ToUpper
                    sTRX_TYPE = formParent.dgvMsgResult.Rows(i).Cells("TRX_TYPE1").Value.ToString.Trim.ToUpper
                    System.Console.WriteLine("sSERIAL_NO" & sSERIAL_NO)
                    If blnIsTRX_TYPE Then
                        Select Case True
                            Case blnIsMSG_KEY And blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY And sSERIAL_NO = SERIAL_NO And TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case blnIsMSG_KEY And Not blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY And TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case Not blnIsMSG_KEY And blnIsSERIAL_NO
                                If SERIAL_NO = sSERIAL_NO And TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case Not blnIsMSG_KEY And Not blnIsSERIAL_NO
                                If TRX_TYPE = sTRX_TYPE Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                        End Select
                    Else
                        Select Case True
                            Case blnIsMSG_KEY And blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY And sSERIAL_NO = SERIAL_NO Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case blnIsMSG_KEY And Not blnIsSERIAL_NO
                                If MSG_KEY = sMSG_KEY Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                            Case Not blnIsMSG_KEY And blnIsSERIAL_NO
                                If SERIAL_NO = sSERIAL_NO Then
                                    formParent.dgvMsgResult.Rows(i).Cells(0).Selected = True
                                    Exit For
                                End If
                        End Select
                    End If
                Next
            End If
        Else
            ' Builds a SQL fragment that begins with AND. Single quotes are doubled so the typed
            ' text stays inside the string literal.
            Dim sFilter As String = ""
            If txtFileName.Text <> "" Then
                ' Example: typing O'B produces AND TRX_FILE_NAME LIKE '%O''B%', which matches the
                ' text anywhere in the name. The text box value is not trimmed.
                sFilter = " AND TRX_FILE_NAME LIKE '%" + txtFileName.Text.Replace("'", "''") + "%'"
            End If
            If sFILE_TYPE.Trim <> "ALL" Then
                If CommonUsing.DBType = "SQL" Then
                    ' Compares the first six characters of TRX_FILE_NAME with the chosen
                    ' file_name. substring and substr are the string functions used for each
                    ' database type.
                    sFilter = sFilter + " AND substring(TRX_FILE_NAME,1,6)= '" + sFILE_TYPE.Replace("'", "''") + "'"
                Else
                    sFilter = sFilter + " AND substr(TRX_FILE_NAME,1,6)= '" + sFILE_TYPE.Replace("'", "''") + "'"
                End If
            End If

            ' The parent applies the fragment to its file list; this form does not run that query
            ' itself.
            formParent.subViewFileListInTRX_DATE(sFilter)
        End If

    End Sub

    Private Sub cboTRX_TYPE_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTRX_TYPE.SelectionChangeCommitted
        ' The selected item is a DataRowView of dtTRX_TYPE. This reads its second column by
        ' position, not by name, so it depends on the column order of gDtService_List.
        TRX_TYPE = cboTRX_TYPE.SelectedItem.Row.ItemArray(1).ToString
    End Sub

    Private Sub FrmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subForm_Load()
    End Sub

    Private Sub btnQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuery.Click
        subSearch()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same assignment as in SelectionChangeCommitted. This event also fires on changes made in
    ''' code, such as binding the data source.
    ''' </summary>
    Private Sub cboTRX_TYPE_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTRX_TYPE.SelectedIndexChanged
        TRX_TYPE = cboTRX_TYPE.SelectedItem.Row.ItemArray(1).ToString
    End Sub

    Private Sub cboFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFileType.SelectedIndexChanged
        ' Column 0 of the file query is file_name, the same value set as ValueMember.
        sFILE_TYPE = cboFileType.SelectedItem.Row.ItemArray(0).ToString
    End Sub
End Class
