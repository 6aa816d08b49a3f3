' Lets the user view and edit database connection settings and save them to a config file. The
' caller sets the properties before showing the form. Load copies them into the controls. subSave
' copies the controls back, passes them to subWriteFileConfig and reports the outcome through
' DialogResult.
Imports Common.CommonUsing
Imports Common.CommonKey

Public Class FrmDBConfig
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property
    Public Property DatabaseType() As String
        Get
            Return _DatabaseType
        End Get
        Set(ByVal Value As String)
            _DatabaseType = Value
        End Set
    End Property
    Public Property DBServer() As String
        Get
            Return _DBServer
        End Get
        Set(ByVal Value As String)
            _DBServer = Value
        End Set
    End Property
    Public Property DBName() As String
        Get
            Return _DBName
        End Get
        Set(ByVal Value As String)
            _DBName = Value
        End Set
    End Property
    Public Property DBUser() As String
        Get
            Return _DBUser
        End Get
        Set(ByVal Value As String)
            _DBUser = Value
        End Set
    End Property
    Public Property DBPass() As String
        Get
            Return _DBPass
        End Get
        Set(ByVal Value As String)
            _DBPass = Value
        End Set
    End Property
    ''' <summary>
    ''' Load reads these fields and subSave overwrites them, so after an OK result the properties
    ''' hold the saved values.
    ''' </summary>
    Private _FileName As String
    Private _DatabaseType As String
    Private _DBServer As String
    Private _DBName As String
    Private _DBUser As String
    Private _DBPass As String
    ''' <summary>
    ''' DatabaseType must not be Nothing when the form loads, because Trim is called on it. Any
    ''' value other than ORA or SQL (trimmed, any case) leaves the option buttons untouched.
    ''' </summary>
    Private Sub FrmDBConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This runs first so the server box has the right state even when no option changes below
        ' and no CheckedChanged event fires.
        Call rdbDbType_changed()

        Select Case _DatabaseType.Trim().ToUpper()
            Case "ORA"
                rdbORACLE.Checked = True
            Case "SQL"
                rdbSQLSERVER.Checked = True
        End Select
        txtDBServer.Text = _DBServer
        txtDBName.Text = _DBName
        txtDBUser.Text = _DBUser
        ' The password box starts empty instead of showing DBPass, so subSave writes whatever the
        ' user types, or an empty string if they type nothing.
        txtDBPass.Text = ""
    End Sub

    Public Sub subSave()
        Try

            ' If neither option is checked, _DatabaseType keeps the value it was loaded with.
            If rdbSQLSERVER.Checked = True Then _DatabaseType = "SQL"
            If rdbORACLE.Checked = True Then _DatabaseType = "ORA"
            _DBServer = txtDBServer.Text
            _DBName = txtDBName.Text
            _DBUser = txtDBUser.Text
            _DBPass = txtDBPass.Text
            Call subWriteFileConfig(_FileName, _DatabaseType, _DBServer, _DBName, _DBUser, _DBPass)

            ' OK is set before closing so a caller using ShowDialog sees that the save succeeded;
            ' if the write throws, this line is skipped and the Catch sets Cancel.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch Ex As Exception
            MsgBox(Ex.Message)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
    End Sub

    Public Sub rdbDbType_changed()
        If rdbORACLE.Checked = True Then
            txtDBServer.Enabled = False
        Else
            txtDBServer.Enabled = True
        End If
    End Sub

    Private Sub rdbORACLE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbORACLE.CheckedChanged
        Call rdbDbType_changed()
    End Sub

    Private Sub rdbSQLSERVER_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbSQLSERVER.CheckedChanged
        Call rdbDbType_changed()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Call subSave()
    End Sub

End Class
