/*
 * Holds one VSTD entry of a VST as six string elements mapped by XmlSerializer, each stored in a
 * private field behind plain accessors.
 */
using System.Xml.Serialization;

namespace CITAD.Common
{
    /// <summary>
    /// There is no XmlType attribute here; inside VST the element name comes from the XmlElement
    /// declaration on VST.VSTDs, and a null property writes no element.
    /// </summary>
    public class VSTD
    {
        private string _STK;
        private string _NTK;
        private string _NDN;
        private string _MCH;
        private string _MND;
        private string _STN;

        [XmlElementAttribute()]
        public string STK { get { return _STK; } set { _STK = value; } }
        [XmlElementAttribute()]
        public string NTK { get { return _NTK; } set { _NTK = value; } }
        [XmlElementAttribute()]
        public string NDN { get { return _NDN; } set { _NDN = value; } }
        [XmlElementAttribute()]
        public string MCH { get { return _MCH; } set { _MCH = value; } }
        [XmlElementAttribute()]
        public string MND { get { return _MND; } set { _MND = value; } }
        [XmlElementAttribute()]
        public string STN { get { return _STN; } set { _STN = value; } }
    }
}
