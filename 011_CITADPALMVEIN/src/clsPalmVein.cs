/*
 * Runs palm-vein checks through VeinUltils objects, each given the connection string from
 * clsCommon.ConnectionStringPV before use. The constructor prepares one instance that the Vein
 * property exposes. The static helpers instead build and configure a new object on every call, so
 * they share no state with that instance or with each other.
 */
namespace CITAD.PALMVEIN
{
    /// <summary>
    /// Wraps bririria.palmvein.VeinUltils for palm-vein checks. The static helpers each build their
    /// own VeinUltils and do not use the instance held here.
    /// </summary>
    public class clsPalmVein
    {
        private const string C_PV_SOFTWARE_CODE = "SW01";

        private bririria.palmvein.VeinUltils vein;

        public bririria.palmvein.VeinUltils Vein
        {
            get { return vein; }
            set { vein = value; }
        }

        public clsPalmVein()
        {
            vein = new bririria.palmvein.VeinUltils();
            vein.ConnectionString = CITAD.Common.clsCommon.ConnectionStringPV();
        }

        public static string fcnCheckVein(string UserID, string veinData, ref string strUserID_List)
        {
            bririria.palmvein.VeinUltils Vein = new bririria.palmvein.VeinUltils();
            string nReturn = "";
            Vein.ConnectionString = CITAD.Common.clsCommon.ConnectionStringPV();
            // UserID must not be null, because its Length is read; an empty UserID runs the check
            // without a user.
            if (UserID.Length > 0)
            {
                nReturn = Vein.CheckVein(UserID, veinData);
            }
            else
            {
                nReturn = Vein.CheckVein("", veinData);
                // Only a "-9" result from the user-less check fills strUserID_List; in every other
                // case the caller's value is left unchanged.
                if (nReturn == "-9")
                {
                    strUserID_List = Vein.get_list_user_id;
                }
            }
            return nReturn;
        }

        public static int fcnCheckBranchUsingPalmVein()
        {
            bririria.palmvein.VeinUltils Vein = new bririria.palmvein.VeinUltils();
            Vein.ConnectionString = CITAD.Common.clsCommon.ConnectionStringPV();
            // The integer result is returned to the caller as given.
            return Vein.CheckBranchAndSofwareUsingPalmVein();
        }

        public static int fcnCheckUserStatus(string UserID)
        {
            bririria.palmvein.VeinUltils Vein = new bririria.palmvein.VeinUltils();
            Vein.ConnectionString = CITAD.Common.clsCommon.ConnectionStringPV();
            return Vein.CheckUserStatus(UserID);
        }
    }
}
