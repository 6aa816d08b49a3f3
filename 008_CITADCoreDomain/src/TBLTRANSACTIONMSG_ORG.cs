using System;
namespace CITAD.Core.Domain {

/// <summary>
/// Transfer message record keyed by a string ID. ID is the only input to GetHashCode, so other
/// fields such as SERIAL_NO or RELATION_NO can repeat without changing hashing.
/// </summary>
[Serializable]
public class TBLTRANSACTIONMSG_ORG: DomainObject< string>{

#region Properties

//Generate from ModelClass:TBLTRANSACTIONMSG_ORG
/// <summary>
/// .
/// MSG_TYPE (VC2)
///</summary>
/// <returns>string</returns>
private string _MSG_TYPE;

public virtual string MSG_TYPE
{
   get{ return _MSG_TYPE;}
   set{ _MSG_TYPE = value;}
}
/// <summary>
/// .
/// TRX_TYPE (VC2)
///</summary>
/// <returns>string</returns>
private string _TRX_TYPE;

public virtual string TRX_TYPE
{
   get{ return _TRX_TYPE;}
   set{ _TRX_TYPE = value;}
}
/// <summary>
/// .
/// ERR_STATUS (VC2)
///</summary>
/// <returns>string</returns>
private string _ERR_STATUS;

public virtual string ERR_STATUS
{
   get{ return _ERR_STATUS;}
   set{ _ERR_STATUS = value;}
}
/// <summary>
/// .
/// SD_TIME (VC2)
///</summary>
/// <returns>string</returns>
private string _SD_TIME;

public virtual string SD_TIME
{
   get{ return _SD_TIME;}
   set{ _SD_TIME = value;}
}
/// <summary>
/// .
/// O_CI_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _O_CI_ID;

public virtual Nullable< long> O_CI_ID
{
   get{ return _O_CI_ID;}
   set{ _O_CI_ID = value;}
}
/// <summary>
/// .
/// RESPONSE_CODE (VC2)
///</summary>
/// <returns>string</returns>
private string _RESPONSE_CODE;

public virtual string RESPONSE_CODE
{
   get{ return _RESPONSE_CODE;}
   set{ _RESPONSE_CODE = value;}
}
/// <summary>
/// .
/// SERIAL_NO (VC2)
///</summary>
/// <returns>string</returns>
private string _SERIAL_NO;

public virtual string SERIAL_NO
{
   get{ return _SERIAL_NO;}
   set{ _SERIAL_NO = value;}
}
/// <summary>
/// .
/// TRX_DATE (VC2)
///</summary>
/// <returns>string</returns>
private string _TRX_DATE;

public virtual string TRX_DATE
{
   get{ return _TRX_DATE;}
   set{ _TRX_DATE = value;}
}
/// <summary>
/// .
/// INPUT_TYPE (VC2)
///</summary>
/// <returns>string</returns>
private string _INPUT_TYPE;

public virtual string INPUT_TYPE
{
   get{ return _INPUT_TYPE;}
   set{ _INPUT_TYPE = value;}
}
/// <summary>
/// .
/// TAD_ID (VC2)
///</summary>
/// <returns>string</returns>
private string _TAD_ID;

public virtual string TAD_ID
{
   get{ return _TAD_ID;}
   set{ _TAD_ID = value;}
}
/// <summary>
/// .
/// E_SIGN (VC2)
///</summary>
/// <returns>string</returns>
private string _E_SIGN;

public virtual string E_SIGN
{
   get{ return _E_SIGN;}
   set{ _E_SIGN = value;}
}
/// <summary>
/// .
/// R_CI_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _R_CI_ID;

public virtual Nullable< long> R_CI_ID
{
   get{ return _R_CI_ID;}
   set{ _R_CI_ID = value;}
}
/// <summary>
/// .
/// O_INDIRECT_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _O_INDIRECT_ID;

/// <summary>
/// Nullable, so a direct message with no indirect party carries null here and in R_INDIRECT_ID.
/// </summary>
public virtual Nullable< long> O_INDIRECT_ID
{
   get{ return _O_INDIRECT_ID;}
   set{ _O_INDIRECT_ID = value;}
}
/// <summary>
/// .
/// R_INDIRECT_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _R_INDIRECT_ID;

public virtual Nullable< long> R_INDIRECT_ID
{
   get{ return _R_INDIRECT_ID;}
   set{ _R_INDIRECT_ID = value;}
}
/// <summary>
/// .
/// BALANCE_TIME (VC2)
///</summary>
/// <returns>string</returns>
private string _BALANCE_TIME;

public virtual string BALANCE_TIME
{
   get{ return _BALANCE_TIME;}
   set{ _BALANCE_TIME = value;}
}
/// <summary>
/// .
/// CURRENCY (VC2)
///</summary>
/// <returns>string</returns>
private string _CURRENCY;

public virtual string CURRENCY
{
   get{ return _CURRENCY;}
   set{ _CURRENCY = value;}
}
/// <summary>
/// .
/// AMOUNT (VC2)
///</summary>
/// <returns>string</returns>
private string _AMOUNT;

/// <summary>
/// The amount is held as text next to CURRENCY. Parsing it needs a known number format, since text
/// amounts may carry separators that culture-dependent parsing reads differently.
/// </summary>
public virtual string AMOUNT
{
   get{ return _AMOUNT;}
   set{ _AMOUNT = value;}
}
/// <summary>
/// .
/// SD_NAME (VC2)
///</summary>
/// <returns>string</returns>
private string _SD_NAME;

public virtual string SD_NAME
{
   get{ return _SD_NAME;}
   set{ _SD_NAME = value;}
}
/// <summary>
/// .
/// SD_ADDR (VC2)
///</summary>
/// <returns>string</returns>
private string _SD_ADDR;

public virtual string SD_ADDR
{
   get{ return _SD_ADDR;}
   set{ _SD_ADDR = value;}
}
/// <summary>
/// .
/// SD_ACCNT (VC2)
///</summary>
/// <returns>string</returns>
private string _SD_ACCNT;

public virtual string SD_ACCNT
{
   get{ return _SD_ACCNT;}
   set{ _SD_ACCNT = value;}
}
/// <summary>
/// .
/// RV_NAME (VC2)
///</summary>
/// <returns>string</returns>
private string _RV_NAME;

public virtual string RV_NAME
{
   get{ return _RV_NAME;}
   set{ _RV_NAME = value;}
}
/// <summary>
/// .
/// RV_ADDR (VC2)
///</summary>
/// <returns>string</returns>
private string _RV_ADDR;

public virtual string RV_ADDR
{
   get{ return _RV_ADDR;}
   set{ _RV_ADDR = value;}
}
/// <summary>
/// .
/// RV_ACCNT (VC2)
///</summary>
/// <returns>string</returns>
private string _RV_ACCNT;

public virtual string RV_ACCNT
{
   get{ return _RV_ACCNT;}
   set{ _RV_ACCNT = value;}
}
/// <summary>
/// .
/// CONTENT (VC2)
///</summary>
/// <returns>string</returns>
private string _CONTENT;

public virtual string CONTENT
{
   get{ return _CONTENT;}
   set{ _CONTENT = value;}
}
/// <summary>
/// .
/// OPERT1 (VC2)
///</summary>
/// <returns>string</returns>
private string _OPERT1;

public virtual string OPERT1
{
   get{ return _OPERT1;}
   set{ _OPERT1 = value;}
}
/// <summary>
/// .
/// OPERT2 (VC2)
///</summary>
/// <returns>string</returns>
private string _OPERT2;

public virtual string OPERT2
{
   get{ return _OPERT2;}
   set{ _OPERT2 = value;}
}
/// <summary>
/// .
/// TRX_STATUS (VC2)
///</summary>
/// <returns>string</returns>
private string _TRX_STATUS;

public virtual string TRX_STATUS
{
   get{ return _TRX_STATUS;}
   set{ _TRX_STATUS = value;}
}
/// <summary>
/// .
/// TRX_FILE_NAME (VC2)
///</summary>
/// <returns>string</returns>
private string _TRX_FILE_NAME;

public virtual string TRX_FILE_NAME
{
   get{ return _TRX_FILE_NAME;}
   set{ _TRX_FILE_NAME = value;}
}
/// <summary>
/// .
/// FILE_CORE (VC2)
///</summary>
/// <returns>string</returns>
private string _FILE_CORE;

public virtual string FILE_CORE
{
   get{ return _FILE_CORE;}
   set{ _FILE_CORE = value;}
}
/// <summary>
/// .
/// RELATION_NO (VC2)
///</summary>
/// <returns>string</returns>
private string _RELATION_NO;

public virtual string RELATION_NO
{
   get{ return _RELATION_NO;}
   set{ _RELATION_NO = value;}
}
/// <summary>
/// .
/// MAC (VC2)
///</summary>
/// <returns>string</returns>
private string _MAC;

/// <summary>
/// Stored as plain text with the other message fields. Any later change to fields it was computed
/// over leaves this value unchanged, because nothing here recomputes it.
/// </summary>
public virtual string MAC
{
   get{ return _MAC;}
   set{ _MAC = value;}
}
/// <summary>
/// .
/// PROCESS (C)
///</summary>
/// <returns>short</returns>
private Nullable<short> _PROCESS;

public virtual Nullable<short> PROCESS
{
   get{ return _PROCESS;}
   set{ _PROCESS = value;}
}
/// <summary>
/// .
/// SD_IDENTIFY (VC2)
///</summary>
/// <returns>string</returns>
private string _SD_IDENTIFY;

public virtual string SD_IDENTIFY
{
   get{ return _SD_IDENTIFY;}
   set{ _SD_IDENTIFY = value;}
}
/// <summary>
/// .
/// RV_IDENTIFY (VC2)
///</summary>
/// <returns>string</returns>
private string _RV_IDENTIFY;

public virtual string RV_IDENTIFY
{
   get{ return _RV_IDENTIFY;}
   set{ _RV_IDENTIFY = value;}
}
/// <summary>
/// .
/// AUTHORIZED (VC2)
///</summary>
/// <returns>string</returns>
private string _AUTHORIZED;

public virtual string AUTHORIZED
{
   get{ return _AUTHORIZED;}
   set{ _AUTHORIZED = value;}
}
/// <summary>
/// .
/// FEE_CI_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _FEE_CI_ID;

/// <summary>
/// Nullable institution id for the fee. It is set independently of FEE_FLAG, and nothing in this
/// class ties the two together.
/// </summary>
public virtual Nullable< long> FEE_CI_ID
{
   get{ return _FEE_CI_ID;}
   set{ _FEE_CI_ID = value;}
}
/// <summary>
/// .
/// FEE_FLAG (VC2)
///</summary>
/// <returns>string</returns>
private string _FEE_FLAG;

public virtual string FEE_FLAG
{
   get{ return _FEE_FLAG;}
   set{ _FEE_FLAG = value;}
}
/// <summary>
/// .
/// REFERENCE (VC2)
///</summary>
/// <returns>string</returns>
private string _REFERENCE;

public virtual string REFERENCE
{
   get{ return _REFERENCE;}
   set{ _REFERENCE = value;}
}
/// <summary>
/// .
/// TAX_CODE (VC2)
///</summary>
/// <returns>string</returns>
private string _TAX_CODE;

public virtual string TAX_CODE
{
   get{ return _TAX_CODE;}
   set{ _TAX_CODE = value;}
}
/// <summary>
/// .
/// SD_CODE (VC2)
///</summary>
/// <returns>string</returns>
private string _SD_CODE;

public virtual string SD_CODE
{
   get{ return _SD_CODE;}
   set{ _SD_CODE = value;}
}
/// <summary>
/// .
/// RV_CODE (VC2)
///</summary>
/// <returns>string</returns>
private string _RV_CODE;

public virtual string RV_CODE
{
   get{ return _RV_CODE;}
   set{ _RV_CODE = value;}
}
/// <summary>
/// .
/// EX_E_SIGN (VC2)
///</summary>
/// <returns>string</returns>
private string _EX_E_SIGN;

public virtual string EX_E_SIGN
{
   get{ return _EX_E_SIGN;}
   set{ _EX_E_SIGN = value;}
}
/// <summary>
/// .
/// MSG_REASON (VC2)
///</summary>
/// <returns>string</returns>
private string _MSG_REASON;

public virtual string MSG_REASON
{
   get{ return _MSG_REASON;}
   set{ _MSG_REASON = value;}
}
/// <summary>
/// .
/// ORIG_ID (VC2)
///</summary>
/// <returns>string</returns>
private string _ORIG_ID;

public virtual string ORIG_ID
{
   get{ return _ORIG_ID;}
   set{ _ORIG_ID = value;}
}
/// <summary>
/// .
/// CONFIRM_ID (VC2)
///</summary>
/// <returns>string</returns>
private string _CONFIRM_ID;

public virtual string CONFIRM_ID
{
   get{ return _CONFIRM_ID;}
   set{ _CONFIRM_ID = value;}
}
/// <summary>
/// .
/// APPR_ID (VC2)
///</summary>
/// <returns>string</returns>
private string _APPR_ID;

public virtual string APPR_ID
{
   get{ return _APPR_ID;}
   set{ _APPR_ID = value;}
}
/// <summary>
/// .
/// CREATE_TIME (C)
///</summary>
/// <returns>string</returns>
private string _CREATE_TIME;

public virtual string CREATE_TIME
{
   get{ return _CREATE_TIME;}
   set{ _CREATE_TIME = value;}
}
/// <summary>
/// .
/// APPR_TIME (VC2)
///</summary>
/// <returns>string</returns>
private string _APPR_TIME;

public virtual string APPR_TIME
{
   get{ return _APPR_TIME;}
   set{ _APPR_TIME = value;}
}
/// <summary>
/// .
/// APPR_IN_TIME (C)
///</summary>
/// <returns>string</returns>
private string _APPR_IN_TIME;

public virtual string APPR_IN_TIME
{
   get{ return _APPR_IN_TIME;}
   set{ _APPR_IN_TIME = value;}
}
/// <summary>
/// .
/// APPR_IN_ID (VC2)
///</summary>
/// <returns>string</returns>
private string _APPR_IN_ID;

public virtual string APPR_IN_ID
{
   get{ return _APPR_IN_ID;}
   set{ _APPR_IN_ID = value;}
}
/// <summary>
/// .
/// CONTENT_EX (VC2)
///</summary>
/// <returns>string</returns>
private string _CONTENT_EX;

public virtual string CONTENT_EX
{
   get{ return _CONTENT_EX;}
   set{ _CONTENT_EX = value;}
}
/// <summary>
/// .
/// GTW_FLAG (VC2)
///</summary>
/// <returns>string</returns>
private string _GTW_FLAG;

public virtual string GTW_FLAG
{
   get{ return _GTW_FLAG;}
   set{ _GTW_FLAG = value;}
}
#endregion

#region Methods
/// <summary>
/// Leaves ID unset. GetHashCode throws until ID is given a value.
/// </summary>
public TBLTRANSACTIONMSG_ORG():base()
{
}

/// <summary>
/// The given id becomes the only hash input for this object.
/// </summary>
public TBLTRANSACTIONMSG_ORG(string id):base()
{
   this.ID = id;

}

/// <summary>
/// A null string ID throws. Set ID via the second constructor or the property before the object is
/// hashed.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
}
