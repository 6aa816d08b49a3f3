/*
 * A string-keyed record that, besides its ID, stores a separate SERV_CODE, two name strings,
 * TUX_SERV, CAT_ID and TABLE_NAME. The hash uses only the ID.
 */
using System;
namespace CITAD.Core.Domain
{
    /// <summary>
    /// BO cho table [TBLSERVICE_LIST].
    /// </summary>
    [Serializable]
    public class TBLSERVICE_LIST : DomainObject<string>
    {
        public TBLSERVICE_LIST() { }

        public TBLSERVICE_LIST(string id)
        {
            this.ID = id;
        }

        /// <summary>
        /// SERV_CODE is independent of the ID. Setting one does not update the other, and the hash
        /// ignores SERV_CODE.
        /// </summary>
        private string _SERV_CODE;
        public virtual string SERV_CODE
        {
            get { return _SERV_CODE; }
            set { _SERV_CODE = value; }
        }
        private string _NAME_E;
        public virtual string NAME_E
        {
            get { return _NAME_E; }
            set { _NAME_E = value; }
        }
        private string _NAME_V;
        public virtual string NAME_V
        {
            get { return _NAME_V; }
            set { _NAME_V = value; }
        }
        private string _TUX_SERV;
        public virtual string TUX_SERV
        {
            get { return _TUX_SERV; }
            set { _TUX_SERV = value; }
        }
        /// <summary>
        /// CAT_ID and TABLE_NAME are free strings, and no lookup or check against other records
        /// happens here.
        /// </summary>
        private string _CAT_ID;
        public virtual string CAT_ID
        {
            get { return _CAT_ID; }
            set { _CAT_ID = value; }
        }
        private string _TABLE_NAME;
        public virtual string TABLE_NAME
        {
            get { return _TABLE_NAME; }
            set { _TABLE_NAME = value; }
        }

        public override int GetHashCode()
        {
            return this.ID.GetHashCode();
        }
    }
}
