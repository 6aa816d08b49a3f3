Option Strict On
Option Explicit On

Namespace CITAD.WEB.VB
Partial Public Class UserDetail

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    Protected WithEvents ScriptManager1 As Global.AjaxControlToolkit.ToolkitScriptManager

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''Label1 control.
    '''</summary>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblHoTen control.
    '''</summary>
    Protected WithEvents lblHoTen As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtFullName control.
    '''</summary>
    Protected WithEvents txtFullName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvTextFullName control.
    '''</summary>
    Protected WithEvents rfvTextFullName As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''lblHanMatKhau control.
    '''</summary>
    Protected WithEvents lblHanMatKhau As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPERIOD control.
    '''</summary>
    Protected WithEvents txtPERIOD As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label8 control.
    '''</summary>
    Protected WithEvents Label8 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNgayHetHan control.
    '''</summary>
    Protected WithEvents lblNgayHetHan As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtExpriteDate control.
    '''</summary>
    Protected WithEvents txtExpriteDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCHANGEPASSWORDATNEXTLOGIN control.
    '''</summary>
    Protected WithEvents lblCHANGEPASSWORDATNEXTLOGIN As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''chkCHANGEPASSWORDATNEXTLOGIN control.
    '''</summary>
    Protected WithEvents chkCHANGEPASSWORDATNEXTLOGIN As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Label5 control.
    '''</summary>
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''rdbDangSuDung control.
    '''</summary>
    Protected WithEvents rdbDangSuDung As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''rdbKhongSuDung control.
    '''</summary>
    Protected WithEvents rdbKhongSuDung As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''lblTenDangNhap control.
    '''</summary>
    Protected WithEvents lblTenDangNhap As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtUserID control.
    '''</summary>
    Protected WithEvents txtUserID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''rfvUserID control.
    '''</summary>
    Protected WithEvents rfvUserID As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''chkMULTI_APP control.
    '''</summary>
    Protected WithEvents chkMULTI_APP As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''lblMatKhau control.
    '''</summary>
    Protected WithEvents lblMatKhau As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtPassWords control.
    '''</summary>
    Protected WithEvents txtPassWords As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblNhapLaiMatKhau control.
    '''</summary>
    Protected WithEvents lblNhapLaiMatKhau As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtReTypePassWords control.
    '''</summary>
    Protected WithEvents txtReTypePassWords As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblGioiTinh control.
    '''</summary>
    Protected WithEvents lblGioiTinh As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RadioNam control.
    '''</summary>
    Protected WithEvents RadioNam As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RadioNu control.
    '''</summary>
    Protected WithEvents RadioNu As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''lblNgaySinh control.
    '''</summary>
    Protected WithEvents lblNgaySinh As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dtpDateOfBirth control.
    '''</summary>
    Protected WithEvents dtpDateOfBirth As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''imgCalendar2 control.
    '''</summary>
    Protected WithEvents imgCalendar2 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lblGhiChu control.
    '''</summary>
    Protected WithEvents lblGhiChu As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtDESCRIPTION control.
    '''</summary>
    Protected WithEvents txtDESCRIPTION As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label4 control.
    '''</summary>
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dgvGroup control.
    '''</summary>
    Protected WithEvents dgvGroup As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''btnSelect control.
    '''</summary>
    Protected WithEvents btnSelect As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''btnDeselect control.
    '''</summary>
    Protected WithEvents btnDeselect As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lblDeselectedGroup control.
    '''</summary>
    Protected WithEvents lblDeselectedGroup As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dgvDeselectedGroup control.
    '''</summary>
    Protected WithEvents dgvDeselectedGroup As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''lblListPermission control.
    '''</summary>
    Protected WithEvents lblListPermission As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tvwPermission control.
    '''</summary>
    Protected WithEvents tvwPermission As Global.System.Web.UI.WebControls.TreeView

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClose control.
    '''</summary>
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CalendarExtender1 control.
    '''</summary>
    Protected WithEvents CalendarExtender1 As Global.AjaxControlToolkit.CalendarExtender

    '''<summary>
    '''MaskedEditExtender2 control.
    '''</summary>
    Protected WithEvents MaskedEditExtender2 As Global.AjaxControlToolkit.MaskedEditExtender

    '''<summary>
    '''ftbRV_Code control.
    '''</summary>
    Protected WithEvents ftbRV_Code As Global.AjaxControlToolkit.FilteredTextBoxExtender

    '''<summary>
    '''hidUserID control.
    '''</summary>
    Protected WithEvents hidUserID As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hidRePwd control.
    '''</summary>
    Protected WithEvents hidRePwd As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hidPwd control.
    '''</summary>
    Protected WithEvents hidPwd As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hidClearPass control.
    '''</summary>
    Protected WithEvents hidClearPass As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hidExpiredDate control.
    '''</summary>
    Protected WithEvents hidExpiredDate As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''MessageBox1 control.
    '''</summary>
    Protected WithEvents MessageBox1 As Global.CITAD.Controls.MessageBox
End Class
End Namespace
