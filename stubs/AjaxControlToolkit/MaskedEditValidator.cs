// Stands in for AjaxControlToolkit.MaskedEditValidator of the outside AjaxControlToolkit (not served
// by any registry): a validator of a text box that a MaskedEditExtender (ControlExtender) extends.
// The stand-in checks on the server what needs no mask: an empty value fails when IsValidEmpty is
// false. Markup sets ControlToValidate and ErrorMessage as for any validator.
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class MaskedEditValidator : BaseValidator
    {
        [IDReferenceProperty]
        public string ControlExtender
        {
            get { return (string)ViewState["ControlExtender"] ?? ""; }
            set { ViewState["ControlExtender"] = value; }
        }

        public bool IsValidEmpty
        {
            get { object o = ViewState["IsValidEmpty"]; return o == null || (bool)o; }
            set { ViewState["IsValidEmpty"] = value; }
        }

        protected override bool EvaluateIsValid()
        {
            string value = GetControlValidationValue(ControlToValidate);
            return IsValidEmpty || (value != null && value.Trim().Length > 0);
        }
    }
}
