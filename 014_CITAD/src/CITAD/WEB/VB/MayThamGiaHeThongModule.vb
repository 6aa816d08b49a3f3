' Writes one user-action log row. It takes a new ID from clsCommon.fcnCreateID for the TBLUSER_LOG
' table and fills a TBLUSER_LOG record with the user, drive and menu IDs plus the current time. It
' then saves the record through TBLUSER_LOGModule.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports CITAD.Common
Imports CITAD.Data
Imports CITAD.Core.Domain
Imports System.Web
Imports System.Web.UI.WebControls

Namespace CITAD.WEB.VB
Public Class MayThamGiaHeThongModule

#Region "-----------Lst Module-------------"

    Public Shared Sub subInsertLog(ByRef strUser_ID As String, ByRef strHDD_ID As Int32, ByRef strMenu_ID As Int64, ByVal strTime As String)
        Dim objUserDB As New TBLUSER_LOGModule
        Dim objData As New TBLUSER_LOG
        Dim intID As Integer
        Try
            intID = clsCommon.fcnCreateID("TBLUSER_LOG")
            objData.ID = intID
            objData.USER_ID = strUser_ID
            objData.HDD_ID = strHDD_ID
            ' ACTION_TIME comes from the server clock, not from an argument. It is written as
            ' year, month, day, hour, minute and second digits with no separators, so sorting the
            ' strings also sorts by time.
            objData.ACTION_TIME = Format(Now, "yyyyMMddHHmmss").ToString
            objData.MENU_ID = strMenu_ID
            objUserDB.Save(objData)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
