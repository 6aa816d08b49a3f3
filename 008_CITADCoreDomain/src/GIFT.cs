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
/// <summary>
/// Keyed by a string ID and hashed by it alone. The same rules as the other string-keyed records
/// apply: set ID before hashing and keep it fixed.
/// </summary>
[Serializable]
public class TBLVST_MCH: DomainObject< string>{

#region Properties

//Generate from ModelClass:TBLVST_MCH
/// <summary>
/// .
/// MA_CHUONG (VC2)
///</summary>
/// <returns>string</returns>
private string _MA_CHUONG;

public virtual string MA_CHUONG
{
   get{ return _MA_CHUONG;}
   set{ _MA_CHUONG = value;}
}
/// <summary>
/// .
/// NAME_V (VC2)
///</summary>
/// <returns>string</returns>
private string _NAME_V;

public virtual string NAME_V
{
   get{ return _NAME_V;}
   set{ _NAME_V = value;}
}
/// <summary>
/// .
/// NAME_E (VC2)
///</summary>
/// <returns>string</returns>
private string _NAME_E;

public virtual string NAME_E
{
   get{ return _NAME_E;}
   set{ _NAME_E = value;}
}
/// <summary>
/// .
/// MA_CAP (VC2)
///</summary>
/// <returns>string</returns>
private string _MA_CAP;

public virtual string MA_CAP
{
   get{ return _MA_CAP;}
   set{ _MA_CAP = value;}
}
/// <summary>
/// .
/// USED (VC2)
///</summary>
/// <returns>string</returns>
private string _USED;

public virtual string USED
{
   get{ return _USED;}
   set{ _USED = value;}
}

#endregion

#region Methods
public TBLVST_MCH():base()
{
}

public TBLVST_MCH(string id):base()
{
   this.ID = id;

}

/// <summary>
/// A null ID throws here. Instances made with the parameterless constructor need an ID before use
/// in a hashed collection.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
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
/// <summary>
/// Keyed by a long ID. The parameterless constructor leaves ID at whatever the base sets, so
/// records not yet given an ID may share one hash.
/// </summary>
[Serializable]
public class TBLMENU_LIST: DomainObject<long>{

#region Properties

//Generate from ModelClass:TBLMENU_LIST
/// <summary>
/// .
/// PARENT_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _PARENT_ID;

/// <summary>
/// Nullable parent reference, so a menu entry can have no parent. Code walking the tree upward must
/// stop at null.
/// </summary>
public virtual Nullable< long> PARENT_ID
{
   get{ return _PARENT_ID;}
   set{ _PARENT_ID = value;}
}
/// <summary>
/// .
/// MENU_NAME_V (C)
///</summary>
/// <returns>string</returns>
private string _MENU_NAME_V;

public virtual string MENU_NAME_V
{
   get{ return _MENU_NAME_V;}
   set{ _MENU_NAME_V = value;}
}
/// <summary>
/// .
/// MENU_NAME_E (C)
///</summary>
/// <returns>string</returns>
private string _MENU_NAME_E;

public virtual string MENU_NAME_E
{
   get{ return _MENU_NAME_E;}
   set{ _MENU_NAME_E = value;}
}
/// <summary>
/// .
/// MENU_TYPE (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _MENU_TYPE;

public virtual Nullable< long> MENU_TYPE
{
   get{ return _MENU_TYPE;}
   set{ _MENU_TYPE = value;}
}
/// <summary>
/// .
/// ACTION_RIGHT (C)
///</summary>
/// <returns>string</returns>
private string _ACTION_RIGHT;

public virtual string ACTION_RIGHT
{
   get{ return _ACTION_RIGHT;}
   set{ _ACTION_RIGHT = value;}
}
/// <summary>
/// .
/// RUN_AT (C)
///</summary>
/// <returns>string</returns>
private string _RUN_AT;

public virtual string RUN_AT
{
   get{ return _RUN_AT;}
   set{ _RUN_AT = value;}
}
/// <summary>
/// .
/// VISIBLE (C)
///</summary>
/// <returns>string</returns>
private string _VISIBLE;

public virtual string VISIBLE
{
   get{ return _VISIBLE;}
   set{ _VISIBLE = value;}
}
/// <summary>
/// .
/// PATH (C)
///</summary>
/// <returns>string</returns>
private string _PATH;

public virtual string PATH
{
   get{ return _PATH;}
   set{ _PATH = value;}
}
/// <summary>
/// .
/// SQ (C)
///</summary>
/// <returns>int</returns>
private Nullable<int> _SQ;

/// <summary>
/// Nullable ordering value. Sorting by SQ has to decide where entries with null go, because
/// Nullable comparisons treat null specially.
/// </summary>
public virtual Nullable<int> SQ
{
   get{ return _SQ;}
   set{ _SQ = value;}
}
#endregion

#region Methods
public TBLMENU_LIST():base()
{
}

public TBLMENU_LIST(long id):base()
{
   this.ID = id;

}

/// <summary>
/// For a long ID this never throws, since Int64.GetHashCode works on any value. It still changes if
/// ID changes, so keep ID fixed while the object is in a hashed collection.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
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
/// <summary>
/// User group keyed by a long ID. The hash comes from ID alone.
/// </summary>
[Serializable]
public class TBLGROUP: DomainObject<long>{

#region Properties

//Generate from ModelClass:TBLGROUP
/// <summary>
/// .
/// GROUP_NAME (C)
///</summary>
/// <returns>string</returns>
private string _GROUP_NAME;

public virtual string GROUP_NAME
{
   get{ return _GROUP_NAME;}
   set{ _GROUP_NAME = value;}
}
/// <summary>
/// .
/// DESCRIPTION (C)
///</summary>
/// <returns>string</returns>
private string _DESCRIPTION;

public virtual string DESCRIPTION
{
   get{ return _DESCRIPTION;}
   set{ _DESCRIPTION = value;}
}
/// <summary>
/// .
/// DATE_CREATED (C)
///</summary>
/// <returns>string</returns>
private string _DATE_CREATED;

public virtual string DATE_CREATED
{
   get{ return _DATE_CREATED;}
   set{ _DATE_CREATED = value;}
}
/// <summary>
/// .
/// IS_LOCKED (C)
///</summary>
/// <returns>string</returns>
private string _IS_LOCKED;

/// <summary>
/// Stored as text rather than bool. Any test on it must compare against the exact string value the
/// program writes.
/// </summary>
public virtual string IS_LOCKED
{
   get{ return _IS_LOCKED;}
   set{ _IS_LOCKED = value;}
}
#endregion

#region Methods
public TBLGROUP():base()
{
}

public TBLGROUP(long id):base()
{
   this.ID = id;

}

/// <summary>
/// Safe to call for any long value of ID. It still depends on ID staying fixed while the object is
/// stored in a hashed collection.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
/// <summary>
/// Participating institution keyed by a long ID. CI_SYSTEM_ID and SERVER_ID are separate nullable
/// values and are distinct from ID.
/// </summary>
[Serializable]
public class TBLCI_LIST: DomainObject<long>{

#region Properties

//Generate from ModelClass:TBLCI_LIST
/// <summary>
/// .
/// CI_CODE (C)
///</summary>
/// <returns>string</returns>
private string _CI_CODE;

public virtual string CI_CODE
{
   get{ return _CI_CODE;}
   set{ _CI_CODE = value;}
}
/// <summary>
/// .
/// CI_SYSTEM_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _CI_SYSTEM_ID;

/// <summary>
/// Nullable and separate from the record's own ID. Code that joins on it must handle null.
/// </summary>
public virtual Nullable< long> CI_SYSTEM_ID
{
   get{ return _CI_SYSTEM_ID;}
   set{ _CI_SYSTEM_ID = value;}
}
/// <summary>
/// .
/// SERVER_ID (C)
///</summary>
/// <returns>long</returns>
private Nullable< long> _SERVER_ID;

public virtual Nullable< long> SERVER_ID
{
   get{ return _SERVER_ID;}
   set{ _SERVER_ID = value;}
}
/// <summary>
/// .
/// PROVINCE_ID (C)
///</summary>
/// <returns>string</returns>
private string _PROVINCE_ID;

public virtual string PROVINCE_ID
{
   get{ return _PROVINCE_ID;}
   set{ _PROVINCE_ID = value;}
}
/// <summary>
/// .
/// USED (C)
///</summary>
/// <returns>string</returns>
private string _USED;

public virtual string USED
{
   get{ return _USED;}
   set{ _USED = value;}
}
/// <summary>
/// .
/// CI_TYPE (C)
///</summary>
/// <returns>string</returns>
private string _CI_TYPE;

public virtual string CI_TYPE
{
   get{ return _CI_TYPE;}
   set{ _CI_TYPE = value;}
}
/// <summary>
/// .
/// CI_CLASS (C)
///</summary>
/// <returns>string</returns>
private string _CI_CLASS;

public virtual string CI_CLASS
{
   get{ return _CI_CLASS;}
   set{ _CI_CLASS = value;}
}
/// <summary>
/// .
/// CI_NAME (C)
///</summary>
/// <returns>string</returns>
private string _CI_NAME;

public virtual string CI_NAME
{
   get{ return _CI_NAME;}
   set{ _CI_NAME = value;}
}
/// <summary>
/// .
/// BRANCH_NAME (C)
///</summary>
/// <returns>string</returns>
private string _BRANCH_NAME;

public virtual string BRANCH_NAME
{
   get{ return _BRANCH_NAME;}
   set{ _BRANCH_NAME = value;}
}
/// <summary>
/// .
/// ADDRESS (C)
///</summary>
/// <returns>string</returns>
private string _ADDRESS;

public virtual string ADDRESS
{
   get{ return _ADDRESS;}
   set{ _ADDRESS = value;}
}
/// <summary>
/// .
/// PHONE_NUMBER (C)
///</summary>
/// <returns>string</returns>
private string _PHONE_NUMBER;

public virtual string PHONE_NUMBER
{
   get{ return _PHONE_NUMBER;}
   set{ _PHONE_NUMBER = value;}
}
/// <summary>
/// .
/// DIRECT_TYPE (C)
///</summary>
/// <returns>string</returns>
private string _DIRECT_TYPE;

public virtual string DIRECT_TYPE
{
   get{ return _DIRECT_TYPE;}
   set{ _DIRECT_TYPE = value;}
}

#endregion

#region Methods
public TBLCI_LIST():base()
{
}

public TBLCI_LIST(long id):base()
{
   this.ID = id;

}

/// <summary>
/// Hashes ID only. Two records with equal IDs get the same hash whatever their other fields hold.
/// </summary>
public override int GetHashCode()
{
    return ID.GetHashCode();
}
#endregion
}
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
