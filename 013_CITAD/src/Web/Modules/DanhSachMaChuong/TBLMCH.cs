/*
 * A serializable data holder with four string properties, each reading and writing its own private
 * field with no checks, so any value, null included, is kept as given.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

namespace CITAD.Web.Modules.DanhSachMaChuong
{
#region TBLMCH
/// <summary>
/// Lets serializers that honor this attribute copy the four private fields.
/// </summary>
[Serializable]
public class TBLMCH
{
	#region Local attributes
	private string _ma_ch;
	private string _name_v;
	private string _name_e;
	private string _used;
	#endregion
	#region Constructors
	/// <summary>
	/// All four fields stay null until their properties are set.
	/// </summary>
	public TBLMCH()
	{
		
	}
	#endregion
	#region Properties

	public string MA_CHUONG { get { return this._ma_ch;} set { this._ma_ch = value;} }
	public string NAME_V { get { return this._name_v;} set { this._name_v = value;} }
	public string NAME_E { get { return this._name_e;} set { this._name_e = value;} }
	public string USED { get { return this._used;} set { this._used = value;} }
	#endregion
    }
#endregion
}
