Imports System.Data
Imports System.Reflection
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' The gateway program's message building (objCom.fcnMakeMessage over the high-value layout held
''' in memory) and the MAC (objCom.fcnCreateMAC) that guards messages and files.
''' </summary>
Public Class GatewayMessageTests

    ''' <summary>Puts a layout where subReadConfigInfo leaves it (mdlCommon.gDtHVFormat).</summary>
    Private Shared Sub SetHVFormat(ByVal dtFormat As DataTable)
        Dim tModule As Type = GetType(objCom).Assembly.GetType("IBPSCommunication.mdlCommon")
        tModule.GetField("gDtHVFormat", BindingFlags.Public Or BindingFlags.Static).SetValue(Nothing, dtFormat)
    End Sub

    Private Shared Function HVMessage() As String
        Dim dtFormat As New DataTable
        dtFormat.Columns.Add("FIELD_CODE") : dtFormat.Columns.Add("FIELD_TYPE")
        dtFormat.Columns.Add("FIELD_SIZE") : dtFormat.Columns.Add("MONEYFIELD")
        dtFormat.Rows.Add("TRX_TYPE", "AN", "6", "F")
        dtFormat.Rows.Add("RESPOND_TIME", "AN", "4", "F")
        dtFormat.Rows.Add("AMOUNT", "N", "12", "T")
        dtFormat.Rows.Add("SD_NAME", "AN", "10", "F")
        dtFormat.Rows.Add("TRX_DATE", "AN", "8", "F")
        SetHVFormat(dtFormat)

        Dim dtTrx As New DataTable
        dtTrx.Columns.Add("TRX_TYPE") : dtTrx.Columns.Add("AMOUNT")
        dtTrx.Columns.Add("SD_NAME") : dtTrx.Columns.Add("TRX_DATE")
        Dim row As DataRow = dtTrx.Rows.Add("101001", "1500000", "Nguyễn", "20261214")
        Return objCom.fcnMakeMessage("HF0000000001", Nothing, row)
    End Function

    <Fact>
    Public Sub HighValueMessageIsLaidOutByTheFormat()
        ' Blank server fields, amounts in minor units zero-filled, text padded by its UTF-8 bytes
        ' ("ễ" takes three of the ten).
        Assert.Equal("101001" & "    " & "000150000000" & "Nguyễn  " & "20261214", HVMessage())
    End Sub

    <Fact>
    Public Sub MacIsSha1OfTheUtf16TextInBase64()
        Assert.Equal("nwT0GoSFFBYgUOPWjBp6u0QdwrU=", objCom.fcnCreateMAC("abc"))
        Assert.Equal("GIJAsVm+OFkiH/IiHGflEUAdaCM=", objCom.fcnCreateMAC(HVMessage()))
    End Sub

    <Fact>
    Public Sub AmountReadWithDecimalPlacesIsSentInMinorUnits()
        HVMessage() ' puts the layout in place
        Dim dtTrx As New DataTable
        dtTrx.Columns.Add("TRX_TYPE") : dtTrx.Columns.Add("AMOUNT", GetType(Decimal))
        dtTrx.Columns.Add("SD_NAME") : dtTrx.Columns.Add("TRX_DATE")
        ' A decimal column of scale two gives 1500000.50, which is 150000050 minor units.
        Dim row As DataRow = dtTrx.Rows.Add("101001", New Decimal(150000050, 0, 0, False, 2), "A", "20261214")
        Assert.Equal("000150000050", objCom.fcnMakeMessage("HF0000000001", Nothing, row).Substring(10, 12))
    End Sub
End Class
