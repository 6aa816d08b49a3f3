''' <summary>
''' Keeps a two-way table that pairs an A-side name with a B-side name and stores a data type,
''' length and default value for each pair. RegisterMap appends each entry to an array and records
''' its array index in two hashtables, one keyed by each side's trimmed, upper-cased name. getMap
''' finds the index through the requested side's hashtable and returns the opposite name with the
''' stored attributes. Numeric names are replaced by running per-side counters, and getMap treats
''' those placeholders as having no counterpart.
''' </summary>
Public Class MapTable
    Private HashAType As New Hashtable
    Private HashBType As New Hashtable
    ''' <summary>
    ''' Count the numeric names registered on each side; the current count also becomes the
    ''' replacement name, so the first numeric A name becomes "1", the second "2".
    ''' </summary>
    Private OtherACount As Integer = 0
    Private OtherBCount As Integer = 0
    Public Enum MapType
        A = 0
        B = 1
    End Enum
    Private Class MapData
        Private _sAName As String
        Private _sBName As String
        Private _tDataType As Type
        Private _iLength As Integer
        Private _DefaultValue As Object

        Public Sub SetData(ByVal sAName As String, ByVal sBName As String, ByVal tDataType As Type, ByVal iLength As Integer, Optional ByVal DefaultValue As Object = "")
            _sAName = sAName
            _sBName = sBName
            _tDataType = tDataType
            _iLength = iLength
            _DefaultValue = DefaultValue
        End Sub
        Public Sub GetData(ByRef sAName As String, ByRef sBName As String, ByRef tDataType As Type, ByRef iLength As Integer, ByRef sDefaultValue As Object)
            sAName = _sAName
            sBName = _sBName
            tDataType = _tDataType
            iLength = _iLength
            sDefaultValue = _DefaultValue
        End Sub
    End Class
    ''' <summary>
    ''' Grows by one element per RegisterMap call; both hashtables hold indexes into it.
    ''' </summary>
    Private _DMap() As MapData

    Public Sub RegisterMap(ByVal sAName As String, ByVal sBName As String, ByVal tDataType As Type, ByVal iLength As Integer, Optional ByVal sDefaultValue As Object = "")
        If _DMap Is Nothing Then
            ReDim Preserve _DMap(0)
        Else
            ReDim Preserve _DMap(_DMap.Length)
        End If
        ' Any numeric name, such as "12" or " 7 ", is discarded in favour of the side's next
        ' counter value.
        If IsNumeric(sAName.Trim) Then
            OtherACount = OtherACount + 1
            sAName = OtherACount.ToString()
        End If
        If IsNumeric(sBName.Trim) Then
            OtherBCount = OtherBCount + 1
            sBName = OtherBCount.ToString()
        End If
        _DMap(_DMap.Length - 1) = New MapData
        _DMap(_DMap.Length - 1).SetData(sAName.Trim.ToUpper, sBName.Trim.ToUpper, tDataType, iLength, sDefaultValue)
        ' Hashtable.Add throws on a duplicate key, so each name must be unique within its side.
        HashAType.Add(sAName.Trim.ToUpper, _DMap.Length - 1)
        HashBType.Add(sBName.Trim.ToUpper, _DMap.Length - 1)
    End Sub

    Public Function getMap(ByVal mtType As MapType, ByVal sInputName As String, ByRef sOutputName As String, ByRef tDataType As Type, ByRef iLength As Integer, ByRef sDefaultValue As Object) As Boolean
        Dim ObjIndex As Object = Nothing
        Dim iIndex As Integer
        Dim sAName As String = ""
        Dim sBName As String = ""
        Try
            sOutputName = ""
            tDataType = Nothing
            iLength = 0
            If mtType = MapType.A Then
                ' The key is used as passed, without trimming or upper-casing, while keys were
                ' stored upper-cased and Hashtable is case-sensitive by default, so callers must
                ' pass the normalized form; a missing key yields Nothing.
                ObjIndex = HashAType(sInputName)
            Else
                ObjIndex = HashBType(sInputName)
            End If
            If ObjIndex Is Nothing Then
                Return False
            End If
            iIndex = CInt(ObjIndex)
            _DMap(iIndex).GetData(sAName, sBName, tDataType, iLength, sDefaultValue)
            If mtType = MapType.A Then
                sOutputName = sBName
            Else
                sOutputName = sAName
            End If
            ' A numeric counterpart is a counter placeholder: for example, an A name registered as
            ' "12" is stored as "1", so looking up its B name returns False.
            If IsNumeric(sOutputName) Then
                sOutputName = ""
                tDataType = Nothing
                iLength = 0
                getMap = False
                Exit Function
            End If
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Returns how many numeric names were replaced on the given side.
    ''' </summary>
    Public Function getOtherCount(ByVal mtType As MapType) As Integer
        If mtType = MapType.A Then
            Return OtherACount
        Else
            Return OtherBCount
        End If
    End Function
End Class
