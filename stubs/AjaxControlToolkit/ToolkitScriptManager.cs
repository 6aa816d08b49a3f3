// Stands in for AjaxControlToolkit.ToolkitScriptManager of the outside AjaxControlToolkit (not served by
// any registry): the pages' script manager. The members the code uses (SetFocus, AsyncPostBackTimeout)
// are the framework ScriptManager's own; the toolkit's script combining is not needed.
using System.Web.UI;

namespace AjaxControlToolkit
{
    public class ToolkitScriptManager : ScriptManager
    {
    }
}
