// Stands in for CrystalDecisions.CrystalReports.Engine.ReportDefinition / Sections / Section /
// ReportObjects / ReportObject of the outside report renderer (not served by any registry): the
// layout of the template. The stand-in does not read templates, so a report has no sections and so
// no report objects (no subreport object is found in a layout).
using System.Collections;
using System.Collections.Generic;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ReportDefinition
    {
        private readonly Sections sections = new Sections();

        public Sections Sections
        {
            get { return sections; }
        }
    }

    public class Sections : IEnumerable
    {
        private readonly List<Section> list = new List<Section>();

        public Section this[int index]
        {
            get { return list[index]; }
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    public class Section
    {
        private readonly ReportObjects reportObjects = new ReportObjects();

        public ReportObjects ReportObjects
        {
            get { return reportObjects; }
        }
    }

    public class ReportObjects : IEnumerable
    {
        private readonly List<ReportObject> list = new List<ReportObject>();

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    public class ReportObject
    {
        public ReportObjectKind Kind { get; internal set; }
    }
}
