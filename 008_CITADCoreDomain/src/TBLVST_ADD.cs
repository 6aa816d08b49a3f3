using System;
namespace CITAD.Core.Domain {

/// <summary>
/// Extra message record keyed by a string ID. Its GetHashCode reads only ID, so no other field
/// affects where it is filed.
/// </summary>
[Serializable]
public class TBLVST_ADD: DomainObject< string>{

#region Properties

//Generate from ModelClass:TBLVST_ADD
/// <summary>
/// .
/// MSG_KEY (VC2)
///</summary>
/// <returns>string</returns>
private string _MSG_KEY;

public virtual string MSG_KEY
{
   get{ return _MSG_KEY;}
   set{ _MSG_KEY = value;}
}
/// <summary>
/// .
/// MSG_TYPE (C)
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
/// TRX_TYPE (C)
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
/// ERR_STATUS (C)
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
/// TRX_DATE (C)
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
/// SD_TIME (C)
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
/// O_CI_CODE (C)
///</summary>
/// <returns>string</returns>
private string _O_CI_CODE;

public virtual string O_CI_CODE
{
   get{ return _O_CI_CODE;}
   set{ _O_CI_CODE = value;}
}
/// <summary>
/// .
/// O_CI_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _O_CI_ID;

/// <summary>
/// Nullable ids here and in R_CI_ID can be absent independently of the matching code strings
/// O_CI_CODE and R_CI_CODE. Nothing in this class keeps the id and the code in step.
/// </summary>
public virtual Nullable< long> O_CI_ID
{
   get{ return _O_CI_ID;}
   set{ _O_CI_ID = value;}
}
/// <summary>
/// .
/// O_RPC_ID (C)
///</summary>
/// <returns>string</returns>
private string _O_RPC_ID;

public virtual string O_RPC_ID
{
   get{ return _O_RPC_ID;}
   set{ _O_RPC_ID = value;}
}
/// <summary>
/// .
/// RESPONSE_CODE (C)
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
/// RESPONSE_TIME (C)
///</summary>
/// <returns>string</returns>
private string _RESPONSE_TIME;

public virtual string RESPONSE_TIME
{
   get{ return _RESPONSE_TIME;}
   set{ _RESPONSE_TIME = value;}
}
/// <summary>
/// .
/// SERIAL_NO (C)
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
/// APPR_ID (C)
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
/// PROCESS_TIME (C)
///</summary>
/// <returns>string</returns>
private string _PROCESS_TIME;

public virtual string PROCESS_TIME
{
   get{ return _PROCESS_TIME;}
   set{ _PROCESS_TIME = value;}
}
/// <summary>
/// .
/// TRX_TYPE_ORG (C)
///</summary>
/// <returns>string</returns>
private string _TRX_TYPE_ORG;

public virtual string TRX_TYPE_ORG
{
   get{ return _TRX_TYPE_ORG;}
   set{ _TRX_TYPE_ORG = value;}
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
/// R_CI_CODE (C)
///</summary>
/// <returns>string</returns>
private string _R_CI_CODE;

public virtual string R_CI_CODE
{
   get{ return _R_CI_CODE;}
   set{ _R_CI_CODE = value;}
}
/// <summary>
/// .
/// CONTENT_EX (C)
///</summary>
/// <returns>string</returns>
private string _CONTENT_EX;

public virtual string CONTENT_EX
{
   get{ return _CONTENT_EX;}
   set{ _CONTENT_EX = value;}
}
#endregion

#region Methods
public TBLVST_ADD():base()
{
}

public TBLVST_ADD(string id):base()
{
   this.ID = id;

}

/// <summary>
/// Hash from ID only. A null string ID throws, and changing ID after insertion into a hashed set
/// loses the entry.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
}
