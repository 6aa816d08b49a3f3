Imports System.Text

''' <summary>
''' Failures inside the Try-wrapped methods below come back as Nothing or False, often after a
''' message box or a log line through CommonUsing.subWriteLog, instead of as exceptions.
''' </summary>
Public Class Encryption
    ''' <summary>
    ''' Wraps one logged-in cIKey1000 session. Each RSA operation resolves a slot index, loads the
    ''' key for that slot's label into the session, then passes the session handle and key handle to
    ''' the native routine. Slot i of arrSerNum and slot i of arrLabel are treated as belonging
    ''' together, so a serial lookup yields the index used to pick the label.
    ''' </summary>
    Public Class cRsaIKey
        Private ikey As cIKey1000
        ''' <summary>
        ''' Holds the password passed to the constructor. Changing it later through IKeyPass does
        ''' not log in again, because login happens only while cIKey1000 is being constructed.
        ''' </summary>
        Private _IKeyPass As String = ""
        Private _SerialNumber As String() = Nothing
        Private _arrDES(31) As Byte

        ''' <summary>
        ''' The order matters. Constructing cIKey1000 opens the session and logs in, and only after
        ''' that can fSerialKey fill the serial and label arrays that every lookup below searches.
        ''' SerialNumber ends up Nothing when the token reports no serials or the read throws.
        ''' </summary>
        Sub New(ByVal sIKeyPass As String)
            _IKeyPass = sIKeyPass
            ikey = New cIKey1000(IKeyPass)
            _SerialNumber = ikey.fSerialKey()
        End Sub

#Region "PROPERTIES"
        Public Property DESKey() As Byte()
            Get
                Return _arrDES
            End Get
            Set(ByVal value As Byte())
                _arrDES = value
            End Set
        End Property

        Public Property IKeyPass() As String
            Get
                Return _IKeyPass
            End Get
            Set(ByVal value As String)
                _IKeyPass = value
            End Set
        End Property

        Public Property SerialNumber() As String()
            Get
                Return _SerialNumber
            End Get
            Set(ByVal value As String())
                _SerialNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the session's label array itself, since .NET arrays are references. A caller
        ''' that writes into it changes the labels later key lookups use.
        ''' </summary>
        Public Function arrLabel() As Byte()()
            Return ikey.arrLabel
        End Function

        Public Function arrSerNum() As Byte()()
            Return ikey.arrSerNum
        End Function
#End Region

#Region "RSA DECRYPTION"
        ''' <summary>
        ''' Decrypts one RSA block with the private key in slot ind. The input must be 1 to 128
        ''' bytes long. A null array makes the Length test throw, and the Catch turns that into
        ''' Nothing. The native call writes into a 1024-byte buffer and returns the plaintext
        ''' length, which then trims the buffer; a return of 24, for example, leaves a 24-byte
        ''' array.
        ''' </summary>
        Public Function fRSA_Decrypt(ByVal desEcrypt As Byte(), ByVal ind As Integer) As Byte()
            Dim aret(1023) As Byte
            Dim intRet As Integer

            Try
                If desEcrypt.Length <= 0 Or desEcrypt Is Nothing Or desEcrypt.Length > 128 Then Return Nothing

                If ind < 0 Then
                    MsgBox("Chưa có Serial number!")
                    Return Nothing
                End If

                ' An ind outside the label array throws here and ends as Nothing through the
                ' Catch.
                If (Not ikey.fGetPrivateKey(ikey.arrLabel(ind))) Then Return Nothing

                ' The length argument is the constant 128, not desEcrypt.Length. The key handle is
                ' read from ikey.pKey, which the fGetPrivateKey call just above has set. Without
                ' that call, whatever key the previous operation loaded would be used.
                intRet = CERT.Ikey1000.rsa_decrypt(ikey.hSession, desEcrypt, 128, aret, ikey.pKey)
                If (intRet <= 0) Then
                    MsgBox("Giải mật mã RSA không thành công!")
                    Return Nothing
                End If
                Array.Resize(aret, intRet)
                Return aret
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Finds the slot by comparing bSerialNum with each token serial, without regard to case,
        ''' and then delegates to the index overload. That overload does the actual key load and
        ''' decryption.
        ''' </summary>
        Public Function fRSA_Decrypt(ByVal desEcrypt As Byte(), ByVal bSerialNum As Byte()) As Byte()
            Dim intRet As Integer

            Try
                If desEcrypt.Length <= 0 Or desEcrypt Is Nothing Or desEcrypt.Length > 128 _
                    Or bSerialNum.Length <= 0 Then Return Nothing

                intRet = iLabelInd(bSerialNum)
                If intRet < 0 Then
                    MsgBox("Chưa có Serial number!")
                    Return Nothing
                End If

                Return fRSA_Decrypt(desEcrypt, intRet)

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Works like the byte-serial overload. An empty sSerialNum returns Nothing before any
        ''' lookup.
        ''' </summary>
        Public Function fRSA_Decrypt(ByVal desEcrypt As Byte(), ByVal sSerialNum As String) As Byte()
            Dim intRet As Integer

            Try
                If desEcrypt.Length <= 0 Or desEcrypt Is Nothing Or desEcrypt.Length > 128 _
                    Or sSerialNum = "" Then Return Nothing

                intRet = sLabelInd(sSerialNum)
                If intRet < 0 Then
                    MsgBox("Chưa có Serial number!")
                    Return Nothing
                End If

                Return fRSA_Decrypt(desEcrypt, intRet)

            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "RSA SIGNATURE"
        ''' <summary>
        ''' Signs b with the private key in slot ind. The native routine writes the signature into a
        ''' 1024-byte buffer and returns its length, and the buffer is trimmed to it; a return of
        ''' 128 gives a 128-byte signature. A zero or negative return shows a message and yields
        ''' Nothing.
        ''' </summary>
        Public Function fRSA_Sign(ByVal b As Byte(), ByVal ind As Integer) As Byte()
            Dim aRet(1023) As Byte
            Dim intRet As Integer
            Try
                If b.Length <= 0 Or b Is Nothing Or ind < 0 Then Return Nothing

                'Lay Private key
                If (Not ikey.fGetPrivateKey(ikey.arrLabel(ind))) Then Return Nothing

                intRet = CERT.Ikey1000.rsa_sign(ikey.hSession, b, b.Length, aRet, ikey.pKey)

                If intRet <= 0 Then
                    MsgBox("Sign không thành công!")
                    Return Nothing
                End If

                Array.Resize(aRet, intRet)
                Return aRet
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The slot is looked up before b is checked. A bSerialNum that matches no serial gives -1,
        ''' and the method returns Nothing without touching the token.
        ''' </summary>
        Public Function fRSA_Sign(ByVal b As Byte(), ByVal bSerialNum As Byte()) As Byte()
            Dim aRet(1023) As Byte
            Try
                Dim intInd As Integer = iLabelInd(bSerialNum)

                If b.Length <= 0 Or b Is Nothing Or intInd < 0 Then Return Nothing
                Return fRSA_Sign(b, intInd)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function fRSA_Sign(ByVal b As Byte(), ByVal sSerialNum As String) As Byte()
            Dim aRet(1023) As Byte
            Try
                Dim intInd As Integer = sLabelInd(sSerialNum)

                If b.Length <= 0 Or b Is Nothing Or intInd < 0 Then Return Nothing
                Return fRSA_Sign(b, intInd)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The text is encoded as UTF-8 before signing. The signature bytes come back as a string
        ''' decoded with Encoding.Default. The string overload of fRSA_Verify decodes the signature
        ''' with the same Default encoding, so the two are meant to be used as a pair. There is no
        ''' Try here, so a null s throws to the caller instead of returning Nothing.
        ''' </summary>
        Public Function fRSA_Sign(ByVal s As String, ByVal ind As Integer) As String
            Dim BytArr As Byte()
            If s.Length <= 0 Or s Is Nothing Or ind < 0 Then Return Nothing
            BytArr = System.Text.Encoding.UTF8.GetBytes(s)
            If BytArr.Length <= 0 Or BytArr Is Nothing Then Return Nothing

            Dim bSig As Byte() = fRSA_Sign(BytArr, ind)
            If bSig Is Nothing Then Return Nothing
            fRSA_Sign = System.Text.Encoding.Default.GetString(bSig)
        End Function

        ''' <summary>
        ''' Same as the index version, except that the slot is first resolved from the serial bytes.
        ''' A lookup result of -1 returns Nothing.
        ''' </summary>
        Public Function fRSA_Sign(ByVal s As String, ByVal bSerialNum As Byte()) As String
            Dim BytArr As Byte()
            Dim intInd As Integer = iLabelInd(bSerialNum)

            If s.Length <= 0 Or s Is Nothing Or intInd < 0 Then Return Nothing
            BytArr = System.Text.Encoding.UTF8.GetBytes(s)
            If BytArr.Length <= 0 Or BytArr Is Nothing Then Return Nothing

            Dim bSig As Byte() = fRSA_Sign(BytArr, intInd)
            If bSig Is Nothing Then Return Nothing
            fRSA_Sign = System.Text.Encoding.Default.GetString(bSig)
        End Function

        Public Function fRSA_Sign(ByVal s As String, ByVal sSerialNum As String) As String
            Dim BytArr As Byte()
            Dim intInd As Integer = sLabelInd(sSerialNum)

            If s.Length <= 0 Or s Is Nothing Or intInd < 0 Then Return Nothing
            BytArr = System.Text.Encoding.UTF8.GetBytes(s)
            If BytArr.Length <= 0 Or BytArr Is Nothing Then Return Nothing

            Dim bSig As Byte() = fRSA_Sign(BytArr, intInd)
            If bSig Is Nothing Then Return Nothing
            fRSA_Sign = System.Text.Encoding.Default.GetString(bSig)
        End Function
#End Region

#Region "RSA VERIFICATION"
        ''' <summary>
        ''' Checks signature d over data b with the public key in slot ind. Only a native result of
        ''' exactly 1 counts as valid. Any other value, zero included, shows a message and returns
        ''' False.
        ''' </summary>
        Public Function fRSA_Verify(ByVal b As Byte(), ByVal d As Byte(), ByVal ind As Integer) As Boolean
            Dim intRet As Integer
            Try
                If b.Length <= 0 Or b Is Nothing Or _
                   d.Length <= 0 Or d Is Nothing Or _
                   ind < 0 Then Return False

                'Lay Public Key
                If (Not ikey.fGetPublicKey(ikey.arrLabel(ind))) Then Return False

                ' The public key handle comes from ikey.pubKey, set by the fGetPublicKey call just
                ' above. It is kept apart from pKey, so loading one key does not replace the
                ' other.
                intRet = CERT.Ikey1000.rsa_verify(ikey.hSession, b, b.Length, d, d.Length, ikey.pubKey)

                If (intRet <> 1) Then
                    MsgBox("Verify không thành công!")
                    Return False
                End If

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Resolves the slot from the serial bytes. Then it relies on the index overload for the
        ''' key load and the native check.
        ''' </summary>
        Public Function fRSA_Verify(ByVal b As Byte(), ByVal d As Byte(), ByVal bSerialNum As Byte()) As Boolean
            Try
                Dim intInd As Integer = iLabelInd(bSerialNum)

                If b.Length <= 0 Or b Is Nothing Or _
                   d.Length <= 0 Or d Is Nothing Or _
                   intInd < 0 Then Return False

                Return fRSA_Verify(b, d, intInd)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function fRSA_Verify(ByVal b As Byte(), ByVal d As Byte(), ByVal sSerialNum As String) As Boolean
            Try
                Dim intInd As Integer = sLabelInd(sSerialNum)

                If b.Length <= 0 Or b Is Nothing Or _
                   d.Length <= 0 Or d Is Nothing Or _
                   intInd < 0 Then Return False

                Return fRSA_Verify(b, d, intInd)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The function returns Boolean, so each Return Nothing here yields False. The data is
        ''' encoded as UTF-8 and the signature as Encoding.Default, matching how the string
        ''' overloads of fRSA_Sign produce them.
        ''' </summary>
        Public Function fRSA_Verify(ByVal s As String, ByVal s1 As String, ByVal sSerialNum As String) As Boolean
            Dim b As Byte()
            Dim d As Byte()
            Dim intInd As Integer

            Try

                intInd = sLabelInd(sSerialNum)

                If s.Length <= 0 Or s Is Nothing Or _
                   s1.Length <= 0 Or s1 Is Nothing Or intInd < 0 Then Return Nothing

                b = System.Text.Encoding.UTF8.GetBytes(s)
                d = System.Text.Encoding.Default.GetBytes(s1)

                If b.Length <= 0 Or b Is Nothing Or _
                   d.Length <= 0 Or d Is Nothing Then
                    Return Nothing
                End If

                Return fRSA_Verify(b, d, intInd)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
#End Region

#Region "PRIVATE FUNCTIONS"
        ''' <summary>
        ''' Does a linear search that decodes each serial and b with Encoding.Default and compares
        ''' them in lower case. For example, a token serial decoding to "AB12" matches b decoding to
        ''' "ab12" and returns that slot. The first match wins. If nothing matches, or any decode
        ''' throws, the result is -1.
        ''' </summary>
        Private Function iLabelInd(ByVal b As Byte()) As Integer
            Try
                Dim i As Integer
                For i = 0 To ikey.arrSerNum.Length - 1
                    If System.Text.Encoding.Default.GetString(ikey.arrSerNum(i)).ToLower() = System.Text.Encoding.Default.GetString(b).ToLower() Then
                        Return i
                    End If
                Next
                Return -1
            Catch ex As Exception
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Same search with a string key. A null b makes ToLower throw, which the Catch turns into
        ''' -1.
        ''' </summary>
        Private Function sLabelInd(ByVal b As String) As Integer
            Try
                Dim i As Integer
                For i = 0 To ikey.arrSerNum.Length - 1
                    If System.Text.Encoding.Default.GetString(ikey.arrSerNum(i)).ToLower() = b.ToLower() Then
                        Return i
                    End If
                Next
                Return -1
            Catch ex As Exception
                Return -1
            End Try
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds the native session handle and the most recently loaded key handles. These are UInteger
    ''' values, and zero means the handle was not obtained. The constructor opens the session and
    ''' logs in. fSerialKey then fills both 30-slot arrays by passing them to getSerNum. Each
    ''' fGetPrivateKey or fGetPublicKey call overwrites its key handle, which cRsaIKey reads right
    ''' afterwards.
    ''' </summary>
    Private Class cIKey1000
#Region "PROPERTIES"
        Private _sPassword As String = ""
        Private _hSession As UInteger = 0
        Private _pKey As UInteger = 0
        Private _pubKey As UInteger = 0
        ''' <summary>
        ''' Thirty slots each, indices 0 to 29, filled in place by getSerNum inside fSerialKey.
        ''' </summary>
        Private _arrLabel(29)() As Byte
        Private _arrSerNum(29)() As Byte

        Protected Friend ReadOnly Property hSession() As UInteger
            Get
                Return _hSession
            End Get
        End Property

        Protected Friend ReadOnly Property pKey() As UInteger
            Get
                Return _pKey
            End Get
        End Property

        Protected Friend ReadOnly Property pubKey() As UInteger
            Get
                Return _pubKey
            End Get
        End Property

        Protected Friend ReadOnly Property arrSerNum() As Byte()()
            Get
                Return _arrSerNum
            End Get
        End Property

        Protected Friend ReadOnly Property arrLabel() As Byte()()
            Get
                Return _arrLabel
            End Get
        End Property
#End Region

#Region "CONSTRUCTED"
        ''' <summary>
        ''' The session is opened first because login takes hSession. A failed login only shows a
        ''' message box; the object is still created and keeps the open session.
        ''' </summary>
        Public Sub New(ByVal pass As String)
            _hSession = CERT.Ikey1000.OpenSession()

            _sPassword = pass
            If (Not fLoginIKey(_sPassword)) Then MsgBox("Login Ikey không thành công!")
        End Sub
#End Region

#Region "PRIVATE FUNCTIONS"
        Private Function fLoginIKey(ByVal s As String) As Boolean
            Return CERT.Ikey1000.loginIkey(hSession, s)
        End Function
#End Region

#Region "FUNCTIONS"
        ''' <summary>
        ''' Converts only the first intCount serial slots to strings with Encoding.Default. A count
        ''' of 2, for example, gives strings from slots 0 and 1. A count of zero or less writes a
        ''' log line and returns Nothing. The label array is filled by the same native call, even
        ''' though only serials are returned.
        ''' </summary>
        Protected Friend Function fSerialKey() As String()
            Dim intCount As Integer
            Dim aSN() As String
            Dim i As Integer
            Dim str() As String

            Try
                intCount = CERT.Ikey1000.getSerNum(hSession, _arrSerNum, _arrLabel)

                If Not (intCount > 0) Then
                    str = New String(0) {}
                    str(0) = "Lấy Serial number IKey không thành công!"
                    CommonUsing.subWriteLog(str)

                    Return Nothing
                End If

                ReDim aSN(intCount - 1)

                For i = 0 To intCount - 1
                    aSN(i) = System.Text.Encoding.Default.GetString(_arrSerNum(i))
                Next
                Return aSN
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' _pKey is overwritten even when the lookup fails, so after a failed call pKey is 0 rather
        ''' than the previously loaded key.
        ''' </summary>
        Protected Friend Function fGetPrivateKey(ByVal b As Byte()) As Boolean
            Dim sList() As String
            Try
                _pKey = CERT.Ikey1000.label2privateKey(hSession, b)

                If Not (pKey > 0) Then
                    sList = New String(0) {}
                    sList(0) = "Lấy Private Key không thành công!"
                    CommonUsing.subWriteLog(sList)
                    Return False
                End If

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' cRsaIKey passes a label from arrLabel here. As with the private key, _pubKey becomes 0
        ''' after a failed lookup.
        ''' </summary>
        Protected Friend Function fGetPublicKey(ByVal bSerialNum As Byte()) As Boolean
            Dim sList() As String
            Try
                _pubKey = CERT.Ikey1000.label2publicKey(hSession, bSerialNum)

                If Not (pubKey > 0) Then
                    sList = New String(0) {}
                    sList(0) = "Lấy Public Key không thành công!"
                    CommonUsing.subWriteLog(sList)
                    Return False
                End If

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region
    End Class

    ''' <summary>
    ''' Binds three exports of IkeySig.dll through Declare. The signature and certificate travel as
    ''' strings rather than byte arrays.
    ''' </summary>
    Public Class cEsign
        Public Declare Function SignMessage Lib "IkeySig.dll" (ByVal message As String, ByVal pbSignature As String, _
                                                               ByRef dwSigLen As Integer, ByVal s_option As String) As Integer
        Public Declare Function VerifyMsg Lib "IkeySig.dll" (ByVal message As String, ByVal pbSignature As String, _
                                                               ByVal Cert_Content As String) As Integer
        Public Declare Function CheckIkey Lib "IkeySig.dll" (ByVal sProvider As String) As Integer

        Sub New(ByVal Serial As String)
            If CheckIkey(Serial) < 0 Then

            End If
        End Sub

        ''' <summary>
        ''' The signature buffer is pre-filled with 1024 spaces and handed to the native call. Trim
        ''' then strips any padding left around the written signature. The size returned through
        ''' dwSigLen is not used, and opt is forwarded unchanged, defaulting to "0".
        ''' </summary>
        Public Function fSign(ByVal msg As String, Optional ByVal opt As String = "0") As String
            Dim sESign As String = Space(1024)
            Dim size As Integer = 0
            SignMessage(msg, sESign, size, opt)
            Return sESign.Trim
        End Function
        ''' <summary>
        ''' Only a native result of 1 counts as verified. Every other value returns False.
        ''' </summary>
        Public Function fVerify(ByVal msg As String, ByVal es As String, ByVal scert As String) As Boolean
            Dim result As Integer = VerifyMsg(msg, es, scert)
            If result <> 1 Then Return False
            Return True
        End Function
    End Class

    Public Class DesCipher
        Private _arrDESKey(15) As Byte
        Private _sProvider As String = "DES"

        ''' <summary>
        ''' The key length selects the provider name. Keys of 16 bytes or fewer use "DES". Longer
        ''' keys use "DES3" only when bytes 16 and 17 are both nonzero; a 24-byte key with nonzero
        ''' bytes there gives "DES3". Because And evaluates both sides, a key longer than 16 bytes
        ''' must have at least 18 bytes, or reading arrKey(17) throws. An empty key returns early,
        ''' keeping the default buffer and provider.
        ''' </summary>
        Sub New(ByVal arrKey As Byte())
            If arrKey.Length <= 0 Then Return
            If arrKey.Length > 16 Then
                If (arrKey(16) <> Convert.ToByte(0) And arrKey(17) <> Convert.ToByte(0)) Then
                    _sProvider = "DES3"
                Else
                    _sProvider = "DES"
                End If
            Else
                _sProvider = "DES"

            End If
            ' The clone keeps later changes to the caller's array out of the stored key.
            _arrDESKey = arrKey.Clone()
        End Sub

        ''' <summary>
        ''' The native routine writes into a 5000-byte buffer and returns the ciphertext length,
        ''' which trims the result. A zero or negative return shows a message and yields Nothing.
        ''' </summary>
        Public Function fDES_Encrypt(ByVal msgEcrypt As Byte()) As Byte()
            Dim aRet(4999) As Byte
            Dim intEnc As Integer

            Try
                If msgEcrypt.Length <= 0 Or msgEcrypt Is Nothing Then Return Nothing

                intEnc = CERT.OpenSSL.des_encrypt(msgEcrypt, aRet, msgEcrypt.Length, _arrDESKey, _sProvider)

                If intEnc <= 0 Then
                    MsgBox("Mã hóa DES không thành công!")
                    Return Nothing
                End If

                Array.Resize(aRet, intEnc)
                Return aRet
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Encodes with Encoding.Default. fDES_Decrypt_str decodes with the same encoding, so a
        ''' string round trip keeps its characters only as far as that code page can represent them.
        ''' </summary>
        Public Function fDES_Encrypt_str(ByVal s As String) As Byte()
            Dim b As Byte()
            If s.Length <= 0 Or s Is Nothing Then Return Nothing
            b = System.Text.Encoding.Default.GetBytes(s)
            Return fDES_Encrypt(b)
        End Function

        ''' <summary>
        ''' The plaintext buffer here is 10000 bytes, twice the encryption buffer. Trimming works
        ''' the same way as in fDES_Encrypt.
        ''' </summary>
        Public Function fDES_Decrypt(ByVal msgEcrypt As Byte()) As Byte()
            Dim aRet(9999) As Byte
            Dim intDec As Integer

            Try
                If msgEcrypt.Length <= 0 Or msgEcrypt Is Nothing Then Return Nothing

                intDec = CERT.OpenSSL.des_decrypt(msgEcrypt, aRet, msgEcrypt.Length, _arrDESKey, _sProvider)

                If intDec <= 0 Then
                    MsgBox("Giải mã hóa DES không thành công!")
                    Return Nothing
                End If

                Array.Resize(aRet, intDec)
                Return aRet
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function fDES_Decrypt_str(ByVal msgEcrypt As Byte()) As String
            Dim b As Byte()
            Dim s As String
            If msgEcrypt.Length <= 0 Or msgEcrypt Is Nothing Then Return Nothing
            b = fDES_Decrypt(msgEcrypt)
            If b Is Nothing Then Return Nothing
            s = System.Text.Encoding.Default.GetString(b)
            Return s
        End Function
    End Class

    ''' <summary>
    ''' Uses the same provider selection as DesCipher. The default "3DES" survives only when the key
    ''' is empty, since every non-empty key sets "DES" or "DES3". Both directions use 1024-byte
    ''' buffers, and the string helpers use UTF-8 instead of Encoding.Default.
    ''' </summary>
    Public Class TripleDesCipher
        Private _arrDESKey(31) As Byte
        Private _sProvider As String = "3DES"

        Sub New(ByVal arrKey As Byte())
            If arrKey.Length <= 0 Then Return
            If arrKey.Length > 16 Then
                If (arrKey(16) <> Convert.ToByte(0) And arrKey(17) <> Convert.ToByte(0)) Then
                    _sProvider = "DES3"
                Else
                    _sProvider = "DES"
                End If
            Else
                _sProvider = "DES"

            End If
            _arrDESKey = arrKey.Clone()
        End Sub

        ''' <summary>
        ''' A ciphertext longer than the 1024-byte buffer cannot be returned whole, so inputs are
        ''' expected to stay below that size.
        ''' </summary>
        Public Function f3DES_Encrypt(ByVal msgEcrypt As Byte()) As Byte()
            Dim aRet(1023) As Byte
            Dim intEnc As Integer

            Try
                If msgEcrypt.Length <= 0 Or msgEcrypt Is Nothing Then Return Nothing

                intEnc = CERT.OpenSSL.des_encrypt(msgEcrypt, aRet, msgEcrypt.Length, _arrDESKey, _sProvider)

                If intEnc <= 0 Then
                    MsgBox("Mã hóa 3DES không thành công!")
                    Return Nothing
                End If

                Array.Resize(aRet, intEnc)
                Return aRet
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function f3DES_Encrypt_str(ByVal s As String) As Byte()
            Dim b As Byte()
            If s.Length <= 0 Or s Is Nothing Then Return Nothing
            b = System.Text.Encoding.UTF8.GetBytes(s)
            Return f3DES_Encrypt(b)
        End Function

        Public Function f3DES_Decrypt(ByVal msgEcrypt As Byte()) As Byte()
            Dim aRet(1023) As Byte
            Dim intDec As Integer

            Try
                If msgEcrypt.Length <= 0 Or msgEcrypt Is Nothing Then Return Nothing

                intDec = CERT.OpenSSL.des_decrypt(msgEcrypt, aRet, msgEcrypt.Length, _arrDESKey, _sProvider)

                If intDec <= 0 Then
                    MsgBox("Giải mã hóa 3DES không thành công!")
                    Return Nothing
                End If

                Array.Resize(aRet, intDec)
                Return aRet
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function f3DES_Decrypt_str(ByVal msgEcrypt As Byte()) As String
            Dim b As Byte()
            If msgEcrypt.Length <= 0 Or msgEcrypt Is Nothing Then Return Nothing
            b = f3DES_Decrypt(msgEcrypt)
            If b Is Nothing Then Return Nothing
            Return System.Text.Encoding.UTF8.GetString(b)
        End Function
    End Class

    Public Class Utils
        ''' <summary>
        ''' Produces two uppercase hex digits per byte; for example, {10, 255} gives "0AFF". A null
        ''' or empty array gives an empty string, not Nothing.
        ''' </summary>
        Public Shared Function fByte2Hex(ByVal b As Byte()) As String
            Dim sb As StringBuilder
            If b Is Nothing OrElse b.Length = 0 Then Return ""
            Dim bi As Byte
            sb = New StringBuilder()

            For Each bi In b
                sb.Append(String.Format("{0:X2}", bi))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Reverses fByte2Hex and accepts either letter case. "0aff" gives {10, 255}. A non-hex
        ''' pair raises a FormatException, which is logged and returns Nothing.
        ''' </summary>
        Public Shared Function fHex2Byte(ByVal h As String) As Byte()
            Dim bRet As Byte()
            Dim i, n As Integer
            If h Is Nothing OrElse h.Length = 0 Then Return Nothing
            Try
                ' h.Length / 2 is a Double, and Convert.ToInt32 rounds half to even. A 5-character
                ' input gives 2 bytes and ignores the last character. A 7-character input gives 4,
                ' so the final Substring runs past the end and the Catch returns Nothing.
                n = Convert.ToInt32(h.Length / 2)
                ReDim bRet(n - 1)
                For i = 0 To n - 1
                    bRet(i) = Convert.ToByte(h.Substring(i * 2, 2), 16)
                Next
                Return bRet
            Catch ex As Exception
                Dim sList(0) As String
                sList(0) = "Lỗi chuỗi vào không chuyển sang Hex!"
                CommonUsing.subWriteLog(sList)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Only a FormatException is caught and logged. Any other exception reaches the caller.
        ''' </summary>
        Public Shared Function fBase642Byte(ByVal base64Encoded As String) As Byte()
            If base64Encoded Is Nothing OrElse base64Encoded.Length = 0 Then Return Nothing
            Try
                Return Convert.FromBase64String(base64Encoded)
            Catch bf As FormatException
                Dim sList(0) As String
                sList(0) = "Chuyển chuỗi Base64 sang Byte không thành công!"
                CommonUsing.subWriteLog(sList)
                Return Nothing

            End Try
        End Function

        ''' <summary>
        ''' An empty or null array gives an empty string. fBase642Byte returns Nothing for empty
        ''' input, so an empty value does not round-trip to the same type of result.
        ''' </summary>
        Public Shared Function fByte2Base64(ByVal b As Byte()) As String
            If b Is Nothing OrElse b.Length = 0 Then Return ""
            Return Convert.ToBase64String(b)
        End Function

    End Class

End Class
