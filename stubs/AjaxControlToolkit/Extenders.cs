// Stands in for the field extenders of the outside AjaxControlToolkit (not served by any registry):
// CalendarExtender, MaskedEditExtender, NumericUpDownExtender and ValidatorCalloutExtender (browser
// helpers only; the stand-in leaves their text box as a plain text box), FilteredTextBoxExtender (the
// text box takes only ValidChars when set, and never InvalidChars) and ConfirmButtonExtender (the
// button asks ConfirmText before it posts back).
using System.Web;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class CalendarExtender : ExtenderControlBase
    {
    }

    public class MaskedEditExtender : ExtenderControlBase
    {
    }

    public class NumericUpDownExtender : ExtenderControlBase
    {
    }

    public class ValidatorCalloutExtender : ExtenderControlBase
    {
    }

    public class FilteredTextBoxExtender : ExtenderControlBase
    {
        public string ValidChars
        {
            get { return (string)ViewState["ValidChars"] ?? ""; }
            set { ViewState["ValidChars"] = value; }
        }

        public string InvalidChars
        {
            get { return (string)ViewState["InvalidChars"] ?? ""; }
            set { ViewState["InvalidChars"] = value; }
        }

        protected override void OnPreRender(System.EventArgs e)
        {
            base.OnPreRender(e);
            WebControl target = FindControlNear(TargetControlID) as WebControl;
            if (target == null) return;
            if (!Enabled) { target.Attributes.Remove("onkeypress"); return; }
            target.Attributes["onkeypress"] = "var c=event.key;if(!c||c.length!=1||event.ctrlKey||event.altKey)return true;"
                + "return ('" + HttpUtility.JavaScriptStringEncode(ValidChars) + "'==''||'" + HttpUtility.JavaScriptStringEncode(ValidChars) + "'.indexOf(c)>=0)"
                + "&&'" + HttpUtility.JavaScriptStringEncode(InvalidChars) + "'.indexOf(c)<0;";
        }
    }

    public class ConfirmButtonExtender : ExtenderControlBase
    {
        public string ConfirmText
        {
            get { return (string)ViewState["ConfirmText"] ?? ""; }
            set { ViewState["ConfirmText"] = value; }
        }

        protected override void OnPreRender(System.EventArgs e)
        {
            base.OnPreRender(e);
            WebControl target = FindControlNear(TargetControlID) as WebControl;
            if (target == null || !Enabled) return;
            target.Attributes["onclick"] = "if(!confirm('" + HttpUtility.JavaScriptStringEncode(ConfirmText) + "'))return false;";
        }
    }
}
