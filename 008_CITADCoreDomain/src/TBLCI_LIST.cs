using System;
namespace CITAD.Core.Domain {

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
}
