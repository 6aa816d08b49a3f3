using System;
namespace CITAD.Core.Domain {

/// <summary>
/// Balance inquiry record keyed by a string ID. All amounts below are strings, so any arithmetic on
/// them needs parsing first.
/// </summary>
[Serializable]
public class TBLINQ_BALANCE: DomainObject< string>{

#region Properties

//Generate from ModelClass:TBLINQ_BALANCE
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
/// USER_ID (C)
///</summary>
/// <returns>string</returns>
private string _USER_ID;

public virtual string USER_ID
{
   get{ return _USER_ID;}
   set{ _USER_ID = value;}
}
/// <summary>
/// .
/// TRX_STATUS (C)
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
/// BALANCE_AMT (C)
///</summary>
/// <returns>string</returns>
private string _BALANCE_AMT;

/// <summary>
/// Text, not a number. Callers must parse it before adding or comparing, for example against DR_SUM
/// or CR_SUM.
/// </summary>
public virtual string BALANCE_AMT
{
   get{ return _BALANCE_AMT;}
   set{ _BALANCE_AMT = value;}
}
/// <summary>
/// .
/// OVERDRAF_AMT (C)
///</summary>
/// <returns>string</returns>
private string _OVERDRAF_AMT;

public virtual string OVERDRAF_AMT
{
   get{ return _OVERDRAF_AMT;}
   set{ _OVERDRAF_AMT = value;}
}
/// <summary>
/// .
/// DR_SUM (C)
///</summary>
/// <returns>string</returns>
private string _DR_SUM;

public virtual string DR_SUM
{
   get{ return _DR_SUM;}
   set{ _DR_SUM = value;}
}
/// <summary>
/// .
/// CR_SUM (C)
///</summary>
/// <returns>string</returns>
private string _CR_SUM;

public virtual string CR_SUM
{
   get{ return _CR_SUM;}
   set{ _CR_SUM = value;}
}
/// <summary>
/// .
/// WAIT_DR_SUM (C)
///</summary>
/// <returns>string</returns>
private string _WAIT_DR_SUM;

public virtual string WAIT_DR_SUM
{
   get{ return _WAIT_DR_SUM;}
   set{ _WAIT_DR_SUM = value;}
}
/// <summary>
/// .
/// WAIT_CR_SUM (C)
///</summary>
/// <returns>string</returns>
private string _WAIT_CR_SUM;

public virtual string WAIT_CR_SUM
{
   get{ return _WAIT_CR_SUM;}
   set{ _WAIT_CR_SUM = value;}
}
/// <summary>
/// .
/// PROCESS (C)
///</summary>
/// <returns>short</returns>
private Nullable<short> _PROCESS;

/// <summary>
/// Same nullable short as on the other records. Null here means unset, not zero.
/// </summary>
public virtual Nullable<short> PROCESS
{
   get{ return _PROCESS;}
   set{ _PROCESS = value;}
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
/// AMOUNT_BLOCK (C)
///</summary>
/// <returns>string</returns>
private string _AMOUNT_BLOCK;

public virtual string AMOUNT_BLOCK
{
   get{ return _AMOUNT_BLOCK;}
   set{ _AMOUNT_BLOCK = value;}
}
#endregion

#region Methods
public TBLINQ_BALANCE():base()
{
}

public TBLINQ_BALANCE(string id):base()
{
   this.ID = id;

}

/// <summary>
/// A null string ID throws here, so assign ID before hashing.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
}
