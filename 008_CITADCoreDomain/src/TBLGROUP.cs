using System;
namespace CITAD.Core.Domain {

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
}
