using System;
namespace CITAD.Core.Domain {

/// <summary>
/// Represents the class: TBLINQ_OVERALL_LIMIT - TBLINQ_OVERALL_LIMIT
/// </summary>
[Serializable]
public class TBLINQ_OVERALL_LIMIT: DomainObject< string>{

#region Properties

//Generate from ModelClass:TBLINQ_OVERALL_LIMIT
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

/// <summary>
/// Nullable, so a record with no originating institution id keeps null here rather than 0.
/// </summary>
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
/// PROCESS (C)
///</summary>
/// <returns>short</returns>
private Nullable<short> _PROCESS;

/// <summary>
/// Nullable short. An unset record reads null, not 0, so checks on PROCESS need to handle the
/// missing case apart from any real value.
/// </summary>
public virtual Nullable<short> PROCESS
{
   get{ return _PROCESS;}
   set{ _PROCESS = value;}
}
/// <summary>
/// .
/// OVERALL_LIMIT (C)
///</summary>
/// <returns>string</returns>
private string _OVERALL_LIMIT;

/// <summary>
/// Limits are kept as text, not numbers, so comparing or summing them needs an explicit parse.
/// Compared as strings, "900" sorts after "1000".
/// </summary>
public virtual string OVERALL_LIMIT
{
   get{ return _OVERALL_LIMIT;}
   set{ _OVERALL_LIMIT = value;}
}
/// <summary>
/// .
/// CURRENT_LIMIT (C)
///</summary>
/// <returns>string</returns>
private string _CURRENT_LIMIT;

public virtual string CURRENT_LIMIT
{
   get{ return _CURRENT_LIMIT;}
   set{ _CURRENT_LIMIT = value;}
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
#endregion

#region Methods
/// <summary>
/// Leaves ID unset. Set it before hashing, or GetHashCode throws for this string-keyed type.
/// </summary>
public TBLINQ_OVERALL_LIMIT():base()
{
}

/// <summary>
/// Passing null here still leaves ID null, with the same effect on GetHashCode.
/// </summary>
public TBLINQ_OVERALL_LIMIT(string id):base()
{
   this.ID = id;

}

/// <summary>
/// The hash depends only on ID, so ID must be set before the object goes into a hashed collection
/// and must not change while it is there. Otherwise the entry is filed under the old hash and
/// lookups miss it. With a string ID left null, as the parameterless constructor leaves it, this
/// call throws NullReferenceException.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
}
