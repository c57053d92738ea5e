// Stand-in for the outside BIM data server bp_BimDataServer (a server of BIM models, their
// topologies, variables, formulas and costs, that is not to be had). Plain: the server holds no
// projects, so every query answers 1 (not found) and hands back no data; filters keep what they
// filter by. The interface GUID is the stand-in's own.
namespace bp_BimDataServer
{
    using System.Runtime.InteropServices;

    public interface SrvApplication
    {
        SrvProjectManager ProjectManager { get; }
        SrvSystemInfo SystemInfo { get; }
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class SrvApplicationClass : SrvApplication
    {
        public SrvProjectManager ProjectManager { get; } = new SrvProjectManager();
        public SrvSystemInfo SystemInfo { get; } = new SrvSystemInfo();
    }

    public class SrvProjectManager
    {
        public int GetProject(SrvDataFilter AFilter, ref SrvProjectData AData)
        {
            AData = null;
            return 1;
        }

        public int GetProjects(SrvDataFilter AFilter, ref SrvDataSet ADataSet)
        {
            ADataSet = new SrvDataSet();
            return 1;
        }
    }

    public class SrvSystemInfo
    {
        public SrvMachineInfo MachineInfo { get; } = new SrvMachineInfo();
    }

    public class SrvMachineInfo
    {
        /// <summary>
        /// The folder of the object master data; none here.
        /// </summary>
        public string ObjektstammDirectory => "";
    }

    /// <summary>
    /// What a query asks for: a kind and its values.
    /// </summary>
    [ComImport, Guid("3F6B2D81-7C4E-4A19-B5D0-9E2A1C7F4B36"), CoClass(typeof(SrvDataFilterClass))]
    public interface SrvDataFilter
    {
        string Kind { get; }
        object[] Values { get; }
        SrvDataFilter CreatePjNrFilter(string APjNr);
        SrvDataFilter CreatePjTypFilter(string APjTyp);
        SrvDataFilter CreateTopologiesFilter(string ATopologyIds, string AVarName);
        SrvDataFilter CreateVariable1Filter(string AVarName, string ACadElemKeyGuid);
        SrvDataFilter CreateVariable2Filter(string AVarName, object AValue);
        SrvDataFilter CreateFormulaValueFilter(string APjNr, string AFormula, string ACadElemKeyGuid);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class SrvDataFilterClass : SrvDataFilter
    {
        public string Kind { get; private set; } = "";
        public object[] Values { get; private set; } = new object[0];

        private SrvDataFilter Create(string kind, params object[] values) => new SrvDataFilterClass { Kind = kind, Values = values };

        public SrvDataFilter CreatePjNrFilter(string APjNr) => Create("PjNr", APjNr);
        public SrvDataFilter CreatePjTypFilter(string APjTyp) => Create("PjTyp", APjTyp);
        public SrvDataFilter CreateTopologiesFilter(string ATopologyIds, string AVarName) => Create("Topologies", ATopologyIds, AVarName);
        public SrvDataFilter CreateVariable1Filter(string AVarName, string ACadElemKeyGuid) => Create("Variable1", AVarName, ACadElemKeyGuid);
        public SrvDataFilter CreateVariable2Filter(string AVarName, object AValue) => Create("Variable2", AVarName, AValue);
        public SrvDataFilter CreateFormulaValueFilter(string APjNr, string AFormula, string ACadElemKeyGuid) => Create("FormulaValue", APjNr, AFormula, ACadElemKeyGuid);
    }

    /// <summary>
    /// The status of a formula's value.
    /// </summary>
    public enum TGetFormulaValueStatus
    {
    }

    public interface SrvProjectData
    {
        SrvProject Project { get; }
        SrvProjectInfo ProjectInfo { get; }
        int GetTopologies(SrvDataFilter AFilter, ref SrvDataSet ADataSet);
        int Topologies(ref SrvDataSet ADataSet);
        int GetFormulaValue(SrvDataFilter AFilter, ref double AValue, ref TGetFormulaValueStatus AStatus);
        int GetVariable(SrvDataFilter AFilter, ref ISrvVariableData AData);
        int GetDistraughtFormula(SrvDataFilter AFilter, ref string AFormula);
    }

    public class SrvProject
    {
        public string PjNr { get; set; } = "";
        public string PjBez { get; set; } = "";
        public string Projektdirectory { get; set; } = "";
    }

    public class SrvProjectInfo
    {
        public int CadInterface { get; set; }
    }

    /// <summary>
    /// The records a query found, read one after the other.
    /// </summary>
    public class SrvDataSet
    {
        public int Count => 0;

        /// <summary>
        /// 0 when the data set holds valid records.
        /// </summary>
        public int Valid => 1;

        public SrvDataProxy First => null;

        public SrvDataProxy Next => null;
    }

    public class SrvDataProxy
    {
        public bool Empty => true;

        public object Data => null;
    }

    public interface SrvTopologyData
    {
        SrvTopology Topology { get; }
        SrvTexte Texte { get; }
        SrvTopologyCosts Costs { get; }
        SrvCadLinkCommon CadLink { get; }
        int Variables(ref SrvDataSet ADataSet);
        int GetVariable(SrvDataFilter AFilter, ref ISrvVariableData AData);
    }

    public class SrvTopology
    {
        public int ID { get; set; }
        public string Code { get; set; } = "";
        public SrvIdCad IdCad { get; } = new SrvIdCad();
    }

    /// <summary>
    /// The id of a CAD entity.
    /// </summary>
    public class SrvIdCad
    {
        public int IdEntity { get; set; }
    }

    public class SrvTexte
    {
        public int IdBezug { get; set; }
        public string Text { get; set; } = "";
    }

    public interface SrvTopologyCosts
    {
        int IdLkt { get; }
        decimal AktuellGP { get; }
        decimal SchaetzGP { get; }
        decimal VergabeGP { get; }
        decimal PrognoseGP { get; }
        decimal AbrechnungGP { get; }
        decimal AktuellSum { get; }
        decimal SchaetzSum { get; }
        decimal VergabeSum { get; }
        decimal PrognoseSum { get; }
        decimal AbrechnungSum { get; }
    }

    public interface ISrvVariableData
    {
        SrvVariable Variable { get; }
        SrvPropertyValue Statement { get; }
        SrvTexte Texte { get; }
        SrvCadLinkCommon CadLink { get; }
    }

    public interface SrvVariableData : ISrvVariableData
    {
    }

    public interface SrvVariable
    {
        int ID { get; }
        int IdBezug { get; }
        string KzBezug { get; }
        string Typ { get; }
        string Name { get; }
        double Menge { get; }
        int ProjektEckwert { get; }
        int Status { get; }
        string Einheit { get; }
        object IdCad { get; }
        int SzBezug { get; }
        int IdEinheit { get; }
        string DatenTyp { get; }
        string KzCalc { get; }
    }

    public interface SrvPropertyValue
    {
        int IdBezug { get; }
        string KzBezug { get; }
        int IdTeilmenge { get; }
        string Formel { get; }
    }

    public interface SrvCadLinkCommon
    {
        int IdElementTyp { get; }
        string Drawing { get; }
    }

    public interface SrvCadLink : SrvCadLinkCommon
    {
    }

    public interface SrvCadLinkGuid : SrvCadLinkCommon
    {
    }
}
