Imports System.Collections.Generic
Imports System.IO
Imports System.Resources
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The gateway program's message catalogue: Resources\IBPSCommunication.MessageEN.resources and
''' MessageVI.resources, built into this folder by 006_IBPSCommunication/src/Resources/Messages.targets
''' and read by Common.CommonUsing.fcnGetMessage in the language that gLang names.
''' </summary>
Public Class MessagesTests
    Private Shared ReadOnly m_strDir As String = Path.GetDirectoryName(GetType(MessagesTests).Assembly.Location)

    ''' <summary>
    ''' fcnGetMessage reads under the application's base directory, so the lookup runs in a domain
    ''' based on this folder, as the program runs from its own.
    ''' </summary>
    Private Shared Function Lookup(ByVal sLang As String, ByVal sKey As String) As String
        Dim domain As AppDomain = AppDomain.CreateDomain("MessagesTests", Nothing, New AppDomainSetup With {.ApplicationBase = m_strDir})
        Try
            domain.SetData("lang", sLang)
            domain.SetData("key", sKey)
            domain.DoCallBack(AddressOf LookupInDomain)
            Return CStr(domain.GetData("text"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub LookupInDomain()
        Dim domain As AppDomain = AppDomain.CurrentDomain
        Global.Common.CommonUsing.gLang = CStr(domain.GetData("lang"))
        domain.SetData("text", Global.Common.CommonUsing.fcnGetMessage(CStr(domain.GetData("key"))))
    End Sub

    <Fact>
    Public Sub KnownKeyGivesItsTextInEachLanguage()
        Assert.Equal("File does not exist:", Lookup("EN", "MsgFileNotExist"))
        Assert.Equal("Tệp không tồn tại:", Lookup("VN", "MsgFileNotExist"))
    End Sub

    <Fact>
    Public Sub EveryKeyTheGatewayCodeUsesHasATextInBothLanguages()
        Dim root As String = m_strDir
        While Not Directory.Exists(Path.Combine(root, "006_IBPSCommunication"))
            root = Path.GetDirectoryName(root)
        End While
        ' The reader matches keys exactly, so each key is looked up as the code writes it.
        Dim keys As New HashSet(Of String)
        For Each part As String In New String() {"004_Common", "005_UpdateVersion", "006_IBPSCommunication"}
            For Each file As String In Directory.GetFiles(Path.Combine(root, part, "src"), "*.vb", SearchOption.AllDirectories)
                For Each m As Match In Regex.Matches(System.IO.File.ReadAllText(file), "fcnGetMessage\s*\(\s*""(\w+)""")
                    keys.Add(m.Groups(1).Value)
                Next
            Next
        Next
        Assert.True(keys.Count >= 5)
        For Each catalogue As String In New String() {"EN", "VI"}
            Using messages As New ResourceSet(Path.Combine(m_strDir, "Resources", "IBPSCommunication.Message" & catalogue & ".resources"))
                Dim missing As New List(Of String)
                For Each key As String In keys
                    If String.IsNullOrEmpty(messages.GetString(key)) Then missing.Add(key)
                Next
                Assert.Equal(New String() {}, missing.ToArray())
            End Using
        Next
    End Sub
End Class
