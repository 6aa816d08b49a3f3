' Runs the application's version update and holds its entry point. subCheckVersionUpdate reads a
' '#'-separated progress row from tblENV_CONTROL, then replaces the updater files and the web
' files (backing each up first) and runs the CITAD and gateway database scripts, recording each
' step's new state in the row. It then either hands control to UpdateVersion.exe or runs the final
' version scripts. The script runners share fcnGetScript, which turns every file in a folder into
' ';'-separated statements, and run them in one transaction "T1". Main starts the main form on an
' STA thread.
Imports System.IO
Imports System.Data
Imports System.Threading
Imports System.ServiceProcess
Imports Common
Imports Common.CommonUsing

Partial Module mdlCommon

#Region "Version Update"

    ''' <summary>
    ''' Runs every statement from the new version's CITAD script folder, which ends in a subfolder
    ''' named after the connection's DBType, inside transaction "T1". It returns True and commits
    ''' only when each insert or update statement reported success. Otherwise it rolls back and
    ''' returns False. On an exception it logs the message and throws a new exception carrying only
    ''' that message.
    ''' </summary>
    Public Function Exec_Script_CITAD(ByVal objDAL As DBTools.DAL) As Boolean
        Dim objArrList As New ArrayList
        Dim isInsertUpdate As Boolean
        Dim isExec As Boolean = False
        Dim sDirectoryUpdate As String = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\SCRIPT\CI_SCRIPT\" & objDAL.DBType
        Try
            Dim sarrExecScripts() As String = fcnGetScript(sDirectoryUpdate)

            If Not objDAL.isConnected Then
                objDAL.Connect()
            End If
            objDAL.StartTransaction("T1")
            For i As Integer = 0 To sarrExecScripts.Length - 1
                isInsertUpdate = False
                ' A statement counts as an insert or update when "insert" or "update" appears
                ' anywhere in its lower-cased text, including inside names or literals. Only these
                ' statements have their result collected.
                isInsertUpdate = sarrExecScripts(i).ToString.ToLower.Contains("insert") Or sarrExecScripts(i).ToString.ToLower.Contains("update")
                If isInsertUpdate Then
                    isExec = objDAL.ExecNonQuery(sarrExecScripts(i), False)
                    objArrList.Add(isExec)
                Else
                    ' Results of all other statements are not recorded, so a False from them does
                    ' not cause a rollback. Only an exception from them aborts the run.
                    objDAL.ExecNonQueryRecord(sarrExecScripts(i), False)
                End If
            Next

            ' With no insert or update statements, or an empty folder, the list holds no False, so
            ' the transaction commits and the function returns True.
            If objArrList.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                isExec = False
            Else
                objDAL.CommitTransaction()
                isExec = True
            End If

            objArrList = Nothing
            Return isExec
        Catch ex As Exception
            Dim sValues(1) As String
            sValues(0) = "mdlCommon.Exec_Script_CITAD"
            sValues(1) = ex.Message
            subWriteLog(sValues)
            Throw (New Exception(ex.Message))

        End Try
    End Function

    ''' <summary>
    ''' Same transaction logic as Exec_Script_CITAD, but it reads the CI_SCRIPT folder itself with
    ''' no DBType subfolder. It also has no Try block, so exceptions from reading files or from the
    ''' DAL reach the caller. subCheckVersionUpdate calls it only after every earlier step
    ''' succeeded.
    ''' </summary>
    Public Function Exec_Script_VERSION(ByVal objDAL As DBTools.DAL) As Boolean
        Dim objArrList As New ArrayList
        Dim isInsertUpdate As Boolean
        Dim isExec As Boolean = False

        Dim sDirectoryUpdate As String = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\SCRIPT\CI_SCRIPT\"
        Dim sarrExecScripts() As String = fcnGetScript(sDirectoryUpdate)

        If Not objDAL.isConnected Then
            objDAL.Connect()
        End If
        objDAL.StartTransaction("T1")
        For i As Integer = 0 To sarrExecScripts.Length - 1
            isInsertUpdate = False
            isInsertUpdate = sarrExecScripts(i).ToString.ToLower.Contains("insert") Or sarrExecScripts(i).ToString.ToLower.Contains("update")
            If isInsertUpdate Then
                isExec = objDAL.ExecNonQuery(sarrExecScripts(i), False)
                objArrList.Add(isExec)
            Else
                objDAL.ExecNonQueryRecord(sarrExecScripts(i), False)
            End If
        Next

        If objArrList.Contains(False) Then
            objDAL.RollbackTransaction("T1")
            isExec = False
        Else
            objDAL.CommitTransaction()
            isExec = True
        End If

        objArrList = Nothing
        Return isExec
    End Function

    ''' <summary>
    ''' Reads every file in dirSource, in the order GetFiles returns them, and splits each file's
    ''' text into statements at ';'. A directory that does not exist makes GetFiles throw, and an
    ''' empty directory yields a zero-length array.
    ''' </summary>
    Public Function fcnGetScript(ByVal dirSource As String) As String()
        Dim objArr As New ArrayList
        Dim sReader As StreamReader
        Dim sQuery As String

        Dim objDirScript As New DirectoryInfo(dirSource)
        For Each f As FileInfo In objDirScript.GetFiles
            sReader = New StreamReader(f.FullName)
            ' Only CR+LF pairs are removed, and lines are joined with nothing between them. For
            ' example, "A;\r\nB;" becomes "A;B;" and splits into "A" and "B". A lone LF stays in
            ' the text.
            sQuery = sReader.ReadToEnd.Replace(vbCrLf, "")
            ' RemoveEmptyEntries drops the empty piece after a trailing ';'. A ';' inside a string
            ' literal still splits that statement in two.
            objArr.AddRange(sQuery.Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries))
            sReader.Dispose()
            sReader.Close()
        Next

        ' With zero statements the upper bound is -1, which gives an empty array rather than an
        ' error.
        Dim sArrQuery(objArr.Count - 1) As String
        For i As Integer = 0 To objArr.Count - 1
            sArrQuery(i) = objArr(i).ToString()
        Next
        Return sArrQuery
    End Function
    ''' <summary>
    ''' Phai khai bao version moi, ngay cu, ngay moi vao bang tblENV_CONTROL
    ''' Tat ca cac table du lieu nhieu phai xu ly tuy chinh, ci-web xu ly theo kieu copy di, copy lai
    ''' </summary>
    Public Sub subCheckVersionUpdate()

        ' sOutput, sMessage and dtValue are only declared here. bIsUpdated is reused first as the
        ' missing-folder flag and then as the result of the status update.
        Dim sOutput(3) As String
        Dim bIsUpdated As Boolean
        Dim dtValue As DataTable

        Dim objDAL_CITAD As DBTools.DAL = Nothing
        Dim objDAL_SCITAD As DBTools.DAL = Nothing

        Dim sQuery As String = ""
        Dim sMessage As String = ""
        Dim sValue As String = ""

        Try
            Dim STAThreadAttribute As New System.STAThreadAttribute
            'Buoc 1: Connect to CITAD database
            objDAL_CITAD = New DBTools.DAL("SQL")
            objDAL_CITAD.DBType = Common.CommonUsing.DBType
            objDAL_CITAD.ServerName = DBServerName
            objDAL_CITAD.DatabaseName = DBDatabaseName
            objDAL_CITAD.UserName = DBUserName
            objDAL_CITAD.Password = DBPassword
            If Not objDAL_CITAD.isConnected Then
                objDAL_CITAD.Connect()
            End If
            'Buoc 2: Connect to gateway database
            objDAL_SCITAD = New DBTools.DAL("SQL")
            objDAL_SCITAD.DBType = DBTypeGW
            objDAL_SCITAD.ServerName = DBServerNameGW
            objDAL_SCITAD.DatabaseName = DBDatabaseNameGW
            objDAL_SCITAD.UserName = DBUserNameGW
            objDAL_SCITAD.Password = DBPasswordGW
            If Not objDAL_SCITAD.isConnected Then
                objDAL_SCITAD.Connect()
            End If
            ' The VALUE is a '#'-separated list of step flags. Positions are 0 updater files, 1
            ' CIWEB files, 2 handover to UpdateVersion.exe, 3 CITAD scripts and 4 gateway scripts.
            ' "0" means pending, "1" done and "2" failed. Fewer than five parts, or no matching
            ' row, raises an exception that the outer Catch reports as a failed update.
            sValue = "SELECT VALUE FROM tblENV_CONTROL WHERE TYPE='VERSION_UPDATE_INFO'"
            dtValue = objDAL_CITAD.ExecQuery(sValue, "tbl")
            sValue = dtValue.Rows(0)("VALUE").ToString
            Dim sArrVersion() As String = sValue.Split("#"c)

            If Not Directory.Exists(gVERSION_DIR) Then
                Directory.CreateDirectory(gVERSION_DIR)
            End If
            ' gVERSION_DIR was just created if it was missing, so in practice this aborts only
            ' when the CITAD or updater folder is missing. In that case the user is told the
            ' update information is not declared, and nothing is written back.
            bIsUpdated = Not Directory.Exists(gCITAD_DIR) Or Not Directory.Exists(gUPDATER_DIR) Or Not Directory.Exists(gVERSION_DIR)
            If bIsUpdated Then
                If gLang = "VN" Then
                    sQuery = "Chưa khai báo thông tin cập nhật phiên bản"
                Else
                    sQuery = "Incorect information for version update"
                End If
                subShowFormMessage(sQuery)
                Exit Sub
            End If

            'Copy DBCONFIG.INI - DBCONFIG.INI Gateway
            Try
                ' A failed copy of DBConfig.ini is only logged and the update continues. The
                ' gateway config and Language.ini copies below are not guarded, so their failure
                ' ends the run in the outer Catch.
                File.Copy("DBConfig.ini", gUPDATER_DIR & "\DBConfig.ini", True)
            Catch ex As Exception
                Dim sValues(1) As String
                sValues(0) = "mdlcommon.subCheckVersionUpdate"
                sValues(1) = ex.ToString
                subWriteLog(sValues)
            End Try
            If File.Exists("DBConfigGW.ini") Then
                File.Copy("DBConfigGW.ini", gUPDATER_DIR & "\DBConfigGW.ini", True)

                File.Copy("Language.ini", gUPDATER_DIR & "\Language.ini", True)
            End If
            'Update ban UPDATER truoc
            If gLang = "VN" Then
                sQuery = "Thực hiện cập nhật phiên bản"
            Else
                sQuery = "Update version"
            End If
            subShowFormMessage(sQuery)
            ' New updater files are copied only after the old ones were backed up into the current
            ' version's UPDATER folder. If the backup fails the flag stays "0", so this step is
            ' tried again on the next run.
            If sArrVersion(0) = "0" Then
                Dim objVersion As New clsVersion
                objVersion.PATH = gUPDATER_DIR
                objVersion.PATH_BACKUP = gVERSION_DIR & "\" & sPrefix & gDATE_CI_VERSION & gCI_VERSION & "\UPDATER"
                objVersion.PATH_UPDATE = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\UPDATER"

                Dim sArrFilesBackup() As String = objVersion.fcnGetFile_UPDATER
                If objVersion.fcnCopyBackupFile(sArrFilesBackup) Then
                    If objVersion.fcnCopyNewFile Then
                        sArrVersion(0) = "1"
                    Else
                        sArrVersion(0) = "2"   'Copy file Moi khong thanh cong
                        subWriteLog("Khong copy duoc file UPDATER vao thu muc: " & gUPDATER_DIR)
                    End If
                Else
                    subWriteLog("Khong backup duoc file UPDATER cu")
                End If
            End If
            If sArrVersion(1) = "0" Then
                'Stop Service Web
                subWriteLog("Stop Service IISAdmin ", fcnStopService("IISAdmin"))
                ' Every IEXPLORE process is killed and IISAdmin is stopped before the web files
                ' are replaced. IISAdmin is started again whether or not the copy succeeded.
                Dim processInstances() As Process = Process.GetProcessesByName("IEXPLORE")
                For Each p As Process In processInstances
                    p.Kill()
                Next
                'Update Ci-web
                Dim objVersion As New clsVersion
                objVersion.PATH = gCITAD_DIR
                objVersion.PATH_BACKUP = gVERSION_DIR & "\" & sPrefix & gDATE_CI_VERSION & gCI_VERSION & "\CIWEB"
                objVersion.PATH_UPDATE = gVERSION_DIR & "\" & sPrefix & gDATE_NEW_VERSION & gNEW_VERSION & "\CIWEB"

                Dim sArrFilesBackup() As String = objVersion.getFileVersion_CIWEB
                ' If the CIWEB backup fails, no new files are copied and the flag stays "0"
                ' without a log entry.
                If objVersion.fcnCopyBackupFile(sArrFilesBackup) Then
                    If objVersion.fcnCopyNewFile Then
                        sArrVersion(1) = "1"
                    Else
                        sArrVersion(1) = "2"   'Copy file Moi khong thanh cong
                        subWriteLog("Khong copy duoc CIWEB")
                    End If
                End If
                subWriteLog("Start Service IISAdmin ", fcnStartService("IISAdmin"))
            End If

            If sArrVersion(3) = "0" Then
                'Update Exec_Script_CITAD
                If Exec_Script_CITAD(objDAL_CITAD) Then
                    sArrVersion(3) = "1"
                    subWriteLog("Exec_Script_CITAD OK ")
                Else
                    sArrVersion(3) = "2"   'Update Exec_Script_CITAD database that bai
                    subWriteLog("Khong thuc thi duoc SCRIPT_CI ")
                End If
            End If

            ' When the gateway is not in use, position 4 is marked done so it does not hold up the
            ' final check.
            If gUseGateway = "1" Then
                If sArrVersion(4) = "0" Then
                    'Update SCITAD 
                    If Exec_Script_Gateway(objDAL_SCITAD) Then
                        sArrVersion(4) = "1"
                        subWriteLog("Exec_Script_Gateway OK ")
                    Else
                        sArrVersion(4) = "2"
                        subWriteLog("Khong thuc thi duoc SCRIPT_GATEWAY ")
                    End If
                End If
            Else
                sArrVersion(4) = "1"
            End If

            ' The flags are saved before the handover decision, so completed steps are skipped and
            ' failed ones stay "2" on later runs. Only the first five positions are written back.
            sQuery = "UPDATE tblENV_CONTROL SET VALUE='" & sArrVersion(0) & "#" & sArrVersion(1) & "#" & sArrVersion(2) & "#" & sArrVersion(3) & "#" & sArrVersion(4) & "' WHERE TYPE='VERSION_UPDATE_INFO'"
            bIsUpdated = objDAL_CITAD.ExecNonQuery(sQuery, True)

            ' While position 2 is still "0", any running UpdateVersion instance is killed,
            ' UpdateVersion.exe is started from the updater folder, and this application exits.
            ' Position 2 is never changed here, so it must be set elsewhere for the final version
            ' scripts to run.
            If sArrVersion(2) = "0" Then
                Dim processInstances() As Process = Process.GetProcessesByName("UpdateVersion")
                For Each p As Process In processInstances
                    p.Kill()
                Next
                Shell(IO.Path.GetFullPath((gUPDATER_DIR & "\UpdateVersion.exe").Replace("\"c, IO.Path.DirectorySeparatorChar)))
                Application.Exit()
                End
            Else
                ' The failure check looks only at positions 1 to 4. Exec_Script_VERSION runs only
                ' when none of them is "2".
                If sArrVersion(1) = "2" Or sArrVersion(2) = "2" Or sArrVersion(3) = "2" Or sArrVersion(4) = "2" Then
                    If gLang = "VN" Then
                        sQuery = "Cập nhật phiên bản không thành công"
                    Else
                        sQuery = "Update version FAIL"
                    End If
                Else
                    If Exec_Script_VERSION(objDAL_CITAD) Then
                        If gLang = "VN" Then
                            sQuery = "Cập nhật phiên bản thành công"
                        Else
                            sQuery = "Update version SUCCEED"
                        End If
                    Else
                        subWriteLog("Exec_Script_VERSION FALL")
                        If gLang = "VN" Then
                            sQuery = "Cập nhật phiên bản không thành công"
                        Else
                            sQuery = "Update version FAIL"
                        End If
                    End If
                End If
                subShowFormMessage(sQuery)
            End If

        Catch ex As Exception
            If gLang = "VN" Then
                sQuery = "Lỗi cập nhật phiên bản"
            Else
                sQuery = "Update version FAIL"
            End If
            subShowFormMessage(sQuery)
            Dim sValues(1) As String
            sValues(0) = "mdlcommon.subCheckVersionUpdate Exception"
            sValues(1) = ex.ToString
            subWriteLog(sValues)
        Finally
            ' Both connections are closed and disposed whichever way the update ended, provided
            ' they were created.
            If Not objDAL_CITAD Is Nothing Then
                If objDAL_CITAD.isConnected Then
                    objDAL_CITAD.Disconnect()
                End If
                objDAL_CITAD.Dispose()
            End If
            If Not objDAL_SCITAD Is Nothing Then
                If objDAL_SCITAD.isConnected Then
                    objDAL_SCITAD.Disconnect()
                End If
                objDAL_SCITAD.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Records each file in sPath in TBLCI_VERSION under sVERSION_TYPE, and returns the result of
    ''' running all generated statements in one ExecNonQueries call. It returns False when the
    ''' folder is missing, genFileInfo returns nothing, or an exception is logged.
    ''' </summary>
    Public Function subUpdateFileInfo(ByVal sVERSION_TYPE As String, ByVal sPath As String, ByVal objDAL As DBTools.DAL) As Boolean
        Dim objVersion As New clsVersion
        Try
            If Not Directory.Exists(sPath) Then
                Dim sValuesx(1) As String
                sValuesx(0) = "UPDATER.subUpdateFileInfo"
                sValuesx(1) = "Khong ton tai thu muc: '" & sPath & "'"
                subWriteLog(sValuesx)
                Return False
            End If

            Dim sArrQueryToExec() As String = Nothing
            Dim sArrInfo() As String = objVersion.genFileInfo(sPath)
            If sArrInfo Is Nothing OrElse sArrInfo.Length <= 0 Then
                Return False
            End If

            ReDim sArrQueryToExec(sArrInfo.Length - 1)
            For i As Integer = 0 To sArrInfo.Length - 1
                Dim dtValue As New DataTable
                ' Each info line is expected to hold five comma-separated fields in the INSERT
                ' column order: name, version, size, created and modified. A comma inside a field
                ' shifts the later fields, and fewer than five fields throws.
                Dim sValues() As String = sArrInfo(i).Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

                ' Field values are placed into the SQL exactly as genFileInfo produced them, with
                ' no quotes added. For the lookup to work, name and version must already be valid
                ' SQL literals.
                dtValue = objDAL.ExecQuery("SELECT * FROM TBLCI_VERSION WHERE VERSION_TYPE='" & sVERSION_TYPE & "' AND FILE_NAME=" & sValues(0).Trim & " AND FILE_VERSION=" & sValues(1).Trim, "tbl")
                If dtValue.Rows.Count > 0 Then
                    ' A row matching type, name and version gets its size and dates updated.
                    ' Otherwise the whole info line becomes the VALUES list after the type.
                    sArrQueryToExec(i) = "UPDATE TBLCI_VERSION SET FILE_SIZE=" & sValues(2).Trim & _
                                        ", FILE_CREATED=" & sValues(3).Trim & _
                                        ", FILE_MODIFIED=" & sValues(4).Trim & _
                                        " WHERE VERSION_TYPE='" & sVERSION_TYPE & "' AND FILE_NAME=" & _
                                        sValues(0).Trim & " AND FILE_VERSION=" & sValues(1).Trim
                Else
                    sArrQueryToExec(i) = "INSERT INTO TBLCI_VERSION(VERSION_TYPE, FILE_NAME, FILE_VERSION, FILE_SIZE, FILE_CREATED, FILE_MODIFIED) VALUES ('" & sVERSION_TYPE & "'," _
                                      & sArrInfo(i) & ")"
                End If
                If Not dtValue Is Nothing Then
                    dtValue = Nothing
                End If
            Next
            If Not objDAL.isConnected Then
                objDAL.Connect()
            End If
            Return objDAL.ExecNonQueries(sArrQueryToExec, True)
        Catch ex As Exception
            Dim sValues(1) As String
            sValues(0) = "UPDATER.subUpdateFileInfo"
            sValues(1) = ex.Message
            subWriteLog(sValues)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the message in a modal FrmMessage and disposes the form once the user closes it. The
    ''' calling thread waits until then.
    ''' </summary>
    Public Sub subShowFormMessage(ByVal sMessage As String)

        Dim frmMessage As New FormCommon.FrmMessage()
        subSetText(frmMessage.lblMessage, sMessage)
        frmMessage.ShowDialog()
        frmMessage.Dispose()

    End Sub
    ''' <summary>
    ''' Same as the one-argument overload, except iInterval is passed to the form's setInterval
    ''' before it is shown.
    ''' </summary>
    Public Sub subShowFormMessage(ByVal sMessage As String, ByVal iInterval As Integer)
        Dim frmMessage As New FormCommon.FrmMessage()
        subSetText(frmMessage.lblMessage, sMessage)
        frmMessage.setInterval(iInterval)
        frmMessage.ShowDialog()
        frmMessage.Dispose()
    End Sub

#End Region

#Region "Stop Service"

    Public Function fcnStopService(ByVal sServiceName As String) As Boolean
        fcnStopService = False
        Try
            Dim oServiceCon As New ServiceController(sServiceName)
            ' Stop requests the stop and then waits up to a minute for the Stopped state. True
            ' means the service stopped. If it throws or times out, Dispose is skipped.
            oServiceCon.Stop()
            oServiceCon.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromMinutes(1))
            fcnStopService = True
            oServiceCon.Dispose()
        Catch ex As Exception
            subWriteLog("fcnStopService", sServiceName, ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' True means only that Start returned without throwing. Unlike fcnStopService, it does not
    ''' wait for the service to reach Running. An exception is logged and the function returns
    ''' False.
    ''' </summary>
    Public Function fcnStartService(ByVal sServiceName As String) As Boolean
        fcnStartService = False
        Try
            Dim oServiceCon As New ServiceController(sServiceName)
            oServiceCon.Start()
            fcnStartService = True
            oServiceCon.Dispose()
        Catch ex As Exception
            subWriteLog("fcnStopService", sServiceName, ex.ToString)
        End Try
    End Function

#End Region

    <STAThread()> _
    Public Sub Main()
        Application.EnableVisualStyles()
        ' The STAThread attribute already makes the main thread STA, so this call only runs if
        ' that attribute has no effect. Windows Forms and dialogs such as FrmMessage need an STA
        ' thread.
        If Thread.CurrentThread.GetApartmentState() <> ApartmentState.STA Then Thread.CurrentThread.SetApartmentState(ApartmentState.STA)
        ' Blocks until frmCommunication closes, at which point Main returns and the application
        ' ends.
        Application.Run(New frmCommunication)

    End Sub

End Module
