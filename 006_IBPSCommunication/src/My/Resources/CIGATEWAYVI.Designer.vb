Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>  _
    Friend Class CIGATEWAYVI
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("CommonGTW.CIGATEWAYVI", GetType(CIGATEWAYVI).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property checkCompletData() As String
            Get
                Return ResourceManager.GetString("checkCompletData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CheckDataFormat() As String
            Get
                Return ResourceManager.GetString("CheckDataFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CheckEsign() As String
            Get
                Return ResourceManager.GetString("CheckEsign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CheckFileName() As String
            Get
                Return ResourceManager.GetString("CheckFileName", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property checkFormatFile() As String
            Get
                Return ResourceManager.GetString("checkFormatFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property CheckValidateTrx() As String
            Get
                Return ResourceManager.GetString("CheckValidateTrx", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property datahavebeenchanged() As String
            Get
                Return ResourceManager.GetString("datahavebeenchanged", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Err_GTW_Trx_Validate() As String
            Get
                Return ResourceManager.GetString("Err_GTW_Trx_Validate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrCommit() As String
            Get
                Return ResourceManager.GetString("ErrCommit", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrCore_GTW_OCT_Process() As String
            Get
                Return ResourceManager.GetString("ErrCore_GTW_OCT_Process", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnCheckExisTransaction() As String
            Get
                Return ResourceManager.GetString("ErrfcnCheckExisTransaction", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnCheckExitsFile() As String
            Get
                Return ResourceManager.GetString("ErrfcnCheckExitsFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnCheckRequiredElements() As String
            Get
                Return ResourceManager.GetString("ErrfcnCheckRequiredElements", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnCheckTransactionDataFormat() As String
            Get
                Return ResourceManager.GetString("ErrfcnCheckTransactionDataFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errfcnCI_GTW_File_Process() As String
            Get
                Return ResourceManager.GetString("errfcnCI_GTW_File_Process", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errfcnCore_GTW_ICT_Process() As String
            Get
                Return ResourceManager.GetString("errfcnCore_GTW_ICT_Process", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnCreateFileTrx() As String
            Get
                Return ResourceManager.GetString("ErrfcnCreateFileTrx", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnCreateICF_GTW() As String
            Get
                Return ResourceManager.GetString("ErrfcnCreateICF_GTW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errfcnCreateResponseFile() As String
            Get
                Return ResourceManager.GetString("errfcnCreateResponseFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errfcnGetLine_Cnt() As String
            Get
                Return ResourceManager.GetString("errfcnGetLine_Cnt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errfcnGetListField() As String
            Get
                Return ResourceManager.GetString("errfcnGetListField", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcngetMAC() As String
            Get
                Return ResourceManager.GetString("ErrfcngetMAC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrFcnGetStructTransaction() As String
            Get
                Return ResourceManager.GetString("ErrFcnGetStructTransaction", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrFcnGetTransactionFromGTW() As String
            Get
                Return ResourceManager.GetString("ErrFcnGetTransactionFromGTW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errfcnGetTransactionNotCreatedFile() As String
            Get
                Return ResourceManager.GetString("errfcnGetTransactionNotCreatedFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnGetTrx_Status() As String
            Get
                Return ResourceManager.GetString("ErrfcnGetTrx_Status", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnGetTrxFromDataOfFile() As String
            Get
                Return ResourceManager.GetString("ErrfcnGetTrxFromDataOfFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnInsertSpace() As String
            Get
                Return ResourceManager.GetString("ErrfcnInsertSpace", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnInsertTrx() As String
            Get
                Return ResourceManager.GetString("ErrfcnInsertTrx", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnInsertZero() As String
            Get
                Return ResourceManager.GetString("ErrfcnInsertZero", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnMakeMessege() As String
            Get
                Return ResourceManager.GetString("ErrfcnMakeMessege", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnRemoveFileToBackUp() As String
            Get
                Return ResourceManager.GetString("ErrfcnRemoveFileToBackUp", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrFcnSign_ON_ICT_TAD() As String
            Get
                Return ResourceManager.GetString("ErrFcnSign_ON_ICT_TAD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnSigning() As String
            Get
                Return ResourceManager.GetString("ErrfcnSigning", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnTADToGTW() As String
            Get
                Return ResourceManager.GetString("ErrfcnTADToGTW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ERRfcnUpdateNonSuccessTrx() As String
            Get
                Return ResourceManager.GetString("ERRfcnUpdateNonSuccessTrx", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property errFcnUpdateTrxResult() As String
            Get
                Return ResourceManager.GetString("errFcnUpdateTrxResult", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnValidateFileFormat() As String
            Get
                Return ResourceManager.GetString("ErrfcnValidateFileFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnWrite_MAC_ICT_TAD() As String
            Get
                Return ResourceManager.GetString("ErrfcnWrite_MAC_ICT_TAD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrfcnWriteLogProcessResult() As String
            Get
                Return ResourceManager.GetString("ErrfcnWriteLogProcessResult", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrGetFieldValue() As String
            Get
                Return ResourceManager.GetString("ErrGetFieldValue", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrInsertFiles() As String
            Get
                Return ResourceManager.GetString("ErrInsertFiles", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrInsertGTW() As String
            Get
                Return ResourceManager.GetString("ErrInsertGTW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrInsertTAD() As String
            Get
                Return ResourceManager.GetString("ErrInsertTAD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrUpdateGTW() As String
            Get
                Return ResourceManager.GetString("ErrUpdateGTW", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrUpdateORG() As String
            Get
                Return ResourceManager.GetString("ErrUpdateORG", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ErrUpdateTransactionmsg_gtw() As String
            Get
                Return ResourceManager.GetString("ErrUpdateTransactionmsg_gtw", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FieldValidFormat() As String
            Get
                Return ResourceManager.GetString("FieldValidFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property FileNameIsInvalid() As String
            Get
                Return ResourceManager.GetString("FileNameIsInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ForMatFileInvalid() As String
            Get
                Return ResourceManager.GetString("ForMatFileInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_Amount_Invalid() As String
            Get
                Return ResourceManager.GetString("Msg_Amount_Invalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_NotBe_Bank_Code() As String
            Get
                Return ResourceManager.GetString("Msg_NotBe_Bank_Code", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property Msg_NotFound_R_CI_CODE() As String
            Get
                Return ResourceManager.GetString("Msg_NotFound_R_CI_CODE", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgCreateFileNotsucc() As String
            Get
                Return ResourceManager.GetString("MsgCreateFileNotsucc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgCurrencyMustVND() As String
            Get
                Return ResourceManager.GetString("MsgCurrencyMustVND", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgCurrencyNull() As String
            Get
                Return ResourceManager.GetString("MsgCurrencyNull", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgDataBeenChanged() As String
            Get
                Return ResourceManager.GetString("msgDataBeenChanged", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgDataCntDecrInvalid() As String
            Get
                Return ResourceManager.GetString("MsgDataCntDecrInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgDataFieldNotEnoungLeng() As String
            Get
                Return ResourceManager.GetString("MsgDataFieldNotEnoungLeng", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgDataIsNotSame() As String
            Get
                Return ResourceManager.GetString("MsgDataIsNotSame", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgErrConnectDB() As String
            Get
                Return ResourceManager.GetString("MsgErrConnectDB", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgErrCreateFile() As String
            Get
                Return ResourceManager.GetString("MsgErrCreateFile", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgEsignInvalid() As String
            Get
                Return ResourceManager.GetString("MsgEsignInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgEsignNotValid() As String
            Get
                Return ResourceManager.GetString("MsgEsignNotValid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgEsignvalid() As String
            Get
                Return ResourceManager.GetString("MsgEsignvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgExistEsign() As String
            Get
                Return ResourceManager.GetString("MsgExistEsign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgExitsInvalidChar() As String
            Get
                Return ResourceManager.GetString("MsgExitsInvalidChar", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgFile_Name_HHInvalid() As String
            Get
                Return ResourceManager.GetString("MsgFile_Name_HHInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgFileFormatInvalid() As String
            Get
                Return ResourceManager.GetString("msgFileFormatInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgFileNameInvalid() As String
            Get
                Return ResourceManager.GetString("msgFileNameInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgFileNotExist() As String
            Get
                Return ResourceManager.GetString("MsgFileNotExist", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgInvalidData() As String
            Get
                Return ResourceManager.GetString("msgInvalidData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property msgInvalidDataFormat() As String
            Get
                Return ResourceManager.GetString("msgInvalidDataFormat", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgInvalidDataType() As String
            Get
                Return ResourceManager.GetString("MsgInvalidDataType", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgLengHeaderInvalid() As String
            Get
                Return ResourceManager.GetString("MsgLengHeaderInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgLengTrailerInvalid() As String
            Get
                Return ResourceManager.GetString("MsgLengTrailerInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotExistEsign() As String
            Get
                Return ResourceManager.GetString("MsgNotExistEsign", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotField() As String
            Get
                Return ResourceManager.GetString("MsgNotField", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFound() As String
            Get
                Return ResourceManager.GetString("MsgNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundFee() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundFee", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundFee_flag() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundFee_flag", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundReference() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundReference", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundRelationNo() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundRelationNo", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundRv_Accnt() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundRv_Accnt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundRV_addr() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundRV_addr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundRV_Code() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundRV_Code", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundRv_name() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundRv_name", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundSD_Accnt() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundSD_Accnt", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundSD_Addr() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundSD_Addr", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundSD_code() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundSD_code", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundSD_NAME() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundSD_NAME", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundTax_Code() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundTax_Code", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotFoundTrx() As String
            Get
                Return ResourceManager.GetString("MsgNotFoundTrx", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotHaveData() As String
            Get
                Return ResourceManager.GetString("MsgNotHaveData", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotHaveHH() As String
            Get
                Return ResourceManager.GetString("MsgNotHaveHH", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgNotHaveTrailer() As String
            Get
                Return ResourceManager.GetString("MsgNotHaveTrailer", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgO_CI_CodeInvalid() As String
            Get
                Return ResourceManager.GetString("MsgO_CI_CodeInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgO_Ci_CodeNotFound() As String
            Get
                Return ResourceManager.GetString("MsgO_Ci_CodeNotFound", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgO_CI_Not_Exist() As String
            Get
                Return ResourceManager.GetString("MsgO_CI_Not_Exist", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgR_CI_Not_Exist() As String
            Get
                Return ResourceManager.GetString("MsgR_CI_Not_Exist", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgTrx_DateInvalid() As String
            Get
                Return ResourceManager.GetString("MsgTrx_DateInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgTRX_TYPEInvalid() As String
            Get
                Return ResourceManager.GetString("MsgTRX_TYPEInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgTrxDateHHTTInvalid() As String
            Get
                Return ResourceManager.GetString("MsgTrxDateHHTTInvalid", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property MsgTrxExisted() As String
            Get
                Return ResourceManager.GetString("MsgTrxExisted", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ValidateTrxSucc() As String
            Get
                Return ResourceManager.GetString("ValidateTrxSucc", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ValidateTrxUnSucc() As String
            Get
                Return ResourceManager.GetString("ValidateTrxUnSucc", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
