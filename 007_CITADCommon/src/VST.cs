/*
 * Defines the XML shape of a VST element for XmlSerializer: repeated VSTD child elements plus
 * thirteen string elements, each backed by a private field with plain accessors. The class holds
 * no logic, so XML reading and writing relies entirely on the serializer's attribute mapping.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace CITAD.Common
{
    [XmlTypeAttribute("VST")]
    public class VST
    {
        /// <summary>
        /// The attribute sits on the list itself, so each item is written as a sibling VSTD element
        /// directly inside VST, with no wrapping collection element; a null list writes no VSTD
        /// elements.
        /// </summary>
        [XmlElementAttribute("VSTD", typeof(VSTD))]
        public List<VSTD> VSTDs = null;
        private string _STC;
        private string _SCT;
        private string _KCT;
        private string _TNT;
        private string _DNT;
        private string _MST;
        private string _MDB;
        private string _CQT;
        private string _TCQ;
        private string _LTH;
        private string _NNT;
        private string _MDT;
        private string _KLN;
        [XmlElementAttribute()]
        public string STC { get { return _STC; } set { _STC = value; } }
        [XmlElementAttribute()]
        public string SCT { get { return _SCT; } set { _SCT = value; } }
        [XmlElementAttribute()]
        public string KCT { get { return _KCT; } set { _KCT = value; } }
        [XmlElementAttribute()]
        public string TNT { get { return _TNT; } set { _TNT = value; } }
        [XmlElementAttribute()]
        public string DNT { get { return _DNT; } set { _DNT = value; } }
        [XmlElementAttribute()]
        public string MST { get { return _MST; } set { _MST = value; } }
        [XmlElementAttribute()]
        public string MDB { get { return _MDB; } set { _MDB = value; } }
        [XmlElementAttribute()]
        public string CQT { get { return _CQT; } set { _CQT = value; } }
        [XmlElementAttribute()]
        public string TCQ { get { return _TCQ; } set { _TCQ = value; } }
        [XmlElementAttribute()]
        public string LTH { get { return _LTH; } set { _LTH = value; } }
        [XmlElementAttribute()]
        public string NNT { get { return _NNT; } set { _NNT = value; } }
        /// <summary>
        /// The C# name and the XML name differ here: this property reads and writes the TKN
        /// element, not an element named MDT.
        /// </summary>
        [XmlElementAttribute("TKN")]
        public string MDT { get { return _MDT; } set { _MDT = value; } }
        [XmlElementAttribute()]
        public string KLN { get { return _KLN; } set { _KLN = value; } }
    }
}
