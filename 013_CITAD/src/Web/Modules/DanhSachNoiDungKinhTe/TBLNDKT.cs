/*
 * Holds one record as four plain string properties, MA_NDKT, NAME_V, NAME_E and USED, each backed
 * by its own field. There are no checks and no defaults, so every value starts null until it is
 * set.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Security.Cryptography;
using CITAD.Common;

namespace CITAD.Web.Modules.DanhSachNoiDungKinhTe
{
    /// <summary>
    /// The Serializable attribute lets instances be stored through binary serialization, which
    /// ASP.NET uses for view state and for out-of-process session storage.
    /// </summary>
    [Serializable()]
    public class TBLNDKT
    {
        private string _ma_ndkt;
        private string _name_v;
        private string _name_e;
        private string _used;


        public TBLNDKT()
        {

        }
        public string MA_NDKT
        {
            get { return _ma_ndkt; }
            set { _ma_ndkt = value; }
        }
        public string NAME_V
        {
            get { return _name_v; }
            set { _name_v = value; }
        }
        public string NAME_E
        {
            get { return _name_e; }
            set { _name_e = value; }
        }
        public string USED
        {
            get { return _used; }
            set { _used = value; }
        }
    }
}
