Imports System.Data.OracleClient
Imports System.IO
Imports System.Reflection
Imports IBPSCommunication

''' <summary>
''' What the tests of the gateway program (006) share: the database stand-in (scripts/db.sh), the
''' settings files the program reads from its working folder, and the members of its module
''' mdlCommon, which the tests reach as the program's own code does.
''' </summary>
Friend Module GatewayProgramHelpers
    Friend Const ANY As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance
    Friend ReadOnly tModule As Type = GetType(objCom).Assembly.GetType("IBPSCommunication.mdlCommon")

    ''' <summary>Starts the database stand-in and opens a connection to one of its schemas.</summary>
    Friend Function OpenDatabase(ByVal sSchema As String) As OracleConnection
        Dim root As String = Path.GetDirectoryName(GetType(GatewayProgramHelpers).Assembly.Location)
        Do Until File.Exists(Path.Combine(root, "scripts", "db.sh"))
            root = Path.GetDirectoryName(root)
        Loop
        Using p As Process = Process.Start(New ProcessStartInfo("bash", "scripts/db.sh start") With {.WorkingDirectory = root, .UseShellExecute = False})
            p.WaitForExit()
        End Using
        Dim db As New OracleConnection("Data Source=127.0.0.1:3307/" & sSchema & ";User Id=citad;Password=citad")
        db.Open()
        Return db
    End Function

    ''' <summary>Writes a database settings file (DBConfig.ini, DBConfigGW.ini) as scripts/start-ibps.sh does.</summary>
    Friend Sub WriteDBConfig(ByVal sFile As String, ByVal sSchema As String)
        File.WriteAllText(sFile, "[DATABASE]" & vbLf & "DBType=ORA" & vbLf & "Server=127.0.0.1" & vbLf &
                          "Database=127.0.0.1:3307/" & sSchema & vbLf & "User=citad" & vbLf & "Password=citad" & vbLf)
    End Sub

    Friend Function Run(ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return tModule.GetMethod(sName, ANY).Invoke(Nothing, args)
    End Function

    Friend Function Field(ByVal sName As String) As Object
        Return tModule.GetField(sName, ANY).GetValue(Nothing)
    End Function

    ''' <summary>Runs SQL with :p0, :p1 ... bound to the values; returns the first value read.</summary>
    Friend Function Sql(ByVal db As OracleConnection, ByVal sText As String, ByVal ParamArray values() As Object) As Object
        Using cmd As New OracleCommand(sText, db)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.Add(New OracleParameter(":p" & i, values(i)))
            Next
            If sText.StartsWith("SELECT") Then Return cmd.ExecuteScalar()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
End Module
