// Stands in for AjaxControlToolkit.ExtenderControlBase of the outside AjaxControlToolkit (not served by
// any registry): what every extender has, the control it extends (TargetControlID, found as the
// toolkit finds it: in the extender's naming container, then in the ones above) and Enabled. An
// extender renders nothing of its own; each one changes its target control before rendering.
using System.Web.UI;

namespace AjaxControlToolkit
{
    public abstract class ExtenderControlBase : Control
    {
        [IDReferenceProperty]
        public string TargetControlID
        {
            get { return (string)ViewState["TargetControlID"] ?? ""; }
            set { ViewState["TargetControlID"] = value; }
        }

        public bool Enabled
        {
            get { object o = ViewState["Enabled"]; return o == null || (bool)o; }
            set { ViewState["Enabled"] = value; }
        }

        /// <summary>The control of that ID nearest to the extender, or null.</summary>
        protected Control FindControlNear(string id)
        {
            if (string.IsNullOrEmpty(id)) return null;
            for (Control container = NamingContainer; container != null; container = container.NamingContainer)
            {
                Control found = container.FindControl(id);
                if (found != null) return found;
            }
            return null;
        }
    }
}
