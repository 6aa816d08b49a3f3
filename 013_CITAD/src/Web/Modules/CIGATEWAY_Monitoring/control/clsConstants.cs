/*
 * Holds one enum whose numbers 1 to 3 are what the session stores, so a stored number maps back to
 * its page only while these values stay fixed.
 */
namespace CITAD.Web.Modules.CIGATEWAY_Monitoring.control
{
    public static class clsConstants
    {
        /// <summary>Session["intErrorPageParent"]: the monitoring page that opened frmErrorList.</summary>
        public enum PARENTERROR
        {
            WEBFRMCIGATEWAYPROC = 1,
            WEBFRMLETTERGWMONITORING = 2,
            WEBFRMCIGATEWAYPROCERROR = 3
        }
    }
}
