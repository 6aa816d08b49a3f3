using System;
namespace CITAD.Core.Domain {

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
}
