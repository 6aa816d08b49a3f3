// Stands in for CrystalDecisions.Shared of the outside report renderer (not served by any registry):
// the parameter values, enums and marker types that 003 (clsBaoCao) and 013 (report pages and the
// generated report wrappers under Web/Modules/ViewReport/BAOCAO) name. Called members only.
using System.Collections.ObjectModel;

namespace CrystalDecisions.Shared
{
    /// <summary>One value of a report parameter.</summary>
    public class ParameterDiscreteValue
    {
        public object Value { get; set; }
    }

    /// <summary>The values handed to a parameter field by ApplyCurrentValues.</summary>
    public class ParameterValues : Collection<ParameterDiscreteValue>
    {
    }

    /// <summary>A parameter field of a report, as the typed report wrappers expose it.</summary>
    public interface IParameterField
    {
    }

    public enum ReportObjectKind
    {
        SubreportObject
    }

    /// <summary>Export formats; the stand-in writes every format as its HTML rendering.</summary>
    public enum ExportFormatType
    {
        PortableDocFormat
    }

    /// <summary>Named by the report wrappers' toolbox attribute only.</summary>
    public class ExportOptions
    {
    }

    /// <summary>The request a cached report source is asked a cache key for.</summary>
    public class RequestContext
    {
    }
}
