using System;
namespace CITAD.Core.Domain {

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
}
