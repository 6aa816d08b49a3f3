' Holds a hard drive's model, type and serial number as three string properties, each backed by a
' private field that is read and written without any checks.
Imports Microsoft.VisualBasic

Namespace CITAD.WEB.VB
Public Class HardDrive

   
    ''' <summary>
    ''' All three fields start as Nothing and stay so until a caller assigns them, so readers must
    ''' expect Nothing.
    ''' </summary>
    Private m_model As String = Nothing
    Private m_type As String = Nothing
    Private m_serialNo As String = Nothing

    Public Property Model() As String
        Get
            Return m_model
        End Get
        Set(ByVal value As String)
            m_model = value
        End Set
    End Property

    Public Property type() As String
        Get
            Return m_type
        End Get
        Set(ByVal value As String)
            m_type = value
        End Set
    End Property

    Public Property SerialNo() As String
        Get
            Return m_serialNo
        End Get
        Set(ByVal value As String)
            m_serialNo = value
        End Set
    End Property


End Class
End Namespace
