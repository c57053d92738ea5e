// Stand-in for the outside BIM data server bp_BimDataServer (a server of evaluated BIM models: their
// projects, topologies (localities), variables, formulas and costs; not to be had). Plain: it reads
// no model file. Its data lie in memory in SrvStore, which a host or a test fills: the model
// projects, and what evaluating each model file gives; bp_AvaBimSrv's model evaluation works on the
// same store. Queries filter that data for real, and formulas are computed from the quantities of
// the element's variables through the bp_CalcEngine stand-in. A call answers 0 when it succeeds.
// The interface GUID is the stand-in's own.
namespace bp_BimDataServer
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Text.RegularExpressions;

    /// <summary>
    /// The server's data: its model projects, what the evaluation of each model file gives (by the
    /// model's name) and the folder of the object master data.
    /// </summary>
    public static class SrvStore
    {
        public static List<SrvProjectData> Projects { get; } = new List<SrvProjectData>();

        public static Dictionary<string, SrvModel> Models { get; } = new Dictionary<string, SrvModel>(StringComparer.OrdinalIgnoreCase);

        public static string ObjektstammDirectory { get; set; } = "";

        public static SrvProjectData FindProject(string APjNr) =>
            Projects.Find(p => string.Equals(p.Project.PjNr, APjNr, StringComparison.OrdinalIgnoreCase));
    }

    /// <summary>
    /// What the evaluation of a model file gives: the CAD program it comes from and its topologies.
    /// </summary>
    public class SrvModel
    {
        public TCadInterface CadInterface { get; set; }

        public List<SrvTopologyData> Topologies { get; } = new List<SrvTopologyData>();
    }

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
            AData = AFilter.Kind == "PjNr" ? SrvStore.FindProject(Convert.ToString(AFilter.Values[0])) : null;
            return AData == null ? 1 : 0;
        }

        public int GetProjects(SrvDataFilter AFilter, ref SrvDataSet ADataSet)
        {
            if (AFilter.Kind != "PjTyp") return 1;
            string typ = Convert.ToString(AFilter.Values[0]);
            ADataSet = new SrvDataSet(null, SrvStore.Projects.Where(p => p.Project.PjTyp == typ));
            return 0;
        }
    }

    public class SrvSystemInfo
    {
        public SrvMachineInfo MachineInfo { get; } = new SrvMachineInfo();
    }

    public class SrvMachineInfo
    {
        public string ObjektstammDirectory => SrvStore.ObjektstammDirectory;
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
    /// The status of a formula's value: computed from the element's variables, the element
    /// (locality) is missing, or a variable of the formula is missing.
    /// </summary>
    public enum TGetFormulaValueStatus
    {
        Computed = 1,
        TopologyMissing = 3,
        VariableMissing = 4,
    }

    /// <summary>
    /// The CAD program that a model comes from.
    /// </summary>
    public enum TCadInterface
    {
        Ifc2x3,
        Ifc,
        Spirit,
        P3cadObjektDB,
        InfoPLUS,
        Revit,
        Desite,
    }

    /// <summary>
    /// A model project: the model it is evaluated from, and, once it is, the model's topologies.
    /// </summary>
    public class SrvProjectData
    {
        public SrvProjectData(string APjNr, string APjBez, string AProjektdirectory)
        {
            Project.PjNr = APjNr;
            Project.PjBez = APjBez;
            Project.Projektdirectory = AProjektdirectory;
        }

        public SrvProject Project { get; } = new SrvProject();
        public SrvProjectInfo ProjectInfo { get; } = new SrvProjectInfo();
        public string Model { get; set; } = "";
        public bool Evaluated { get; set; }
        public List<SrvTopologyData> TopologyList { get; } = new List<SrvTopologyData>();

        /// <summary>
        /// Counts the evaluations and changes; a data set read before the last one is stale.
        /// </summary>
        public int Version { get; set; }

        public int Topologies(ref SrvDataSet ADataSet)
        {
            if (!Evaluated) return 1;
            ADataSet = new SrvDataSet(this, TopologyList);
            return 0;
        }

        /// <summary>
        /// The topologies of the ids given (separated by ";"), each showing only the variable named, or
        /// all variables when no name is given.
        /// </summary>
        public int GetTopologies(SrvDataFilter AFilter, ref SrvDataSet ADataSet)
        {
            if (!Evaluated || AFilter.Kind != "Topologies") return 1;
            var ids = Convert.ToString(AFilter.Values[0]).Split(';').Where(id => id.Trim() != "").Select(id => int.Parse(id.Trim())).ToList();
            string varName = Convert.ToString(AFilter.Values[1]);
            ADataSet = new SrvDataSet(this, TopologyList.Where(t => ids.Contains(t.Topology.ID)).Select(t => t.Showing(varName)));
            return 0;
        }

        /// <summary>
        /// The value of a formula (or a variable's name) on the element of the CAD GUID given.
        /// </summary>
        public int GetFormulaValue(SrvDataFilter AFilter, ref double AValue, ref TGetFormulaValueStatus AStatus)
        {
            if (!IsFormulaFilter(AFilter)) return 1;
            AValue = 0;
            SrvTopologyData element = Element(Convert.ToString(AFilter.Values[2]));
            if (element == null)
            {
                AStatus = TGetFormulaValueStatus.TopologyMissing;
                return 0;
            }
            try
            {
                AValue = element.Compute(Convert.ToString(AFilter.Values[1]));
                AStatus = TGetFormulaValueStatus.Computed;
            }
            catch (ArgumentException)
            {
                AStatus = TGetFormulaValueStatus.VariableMissing;
            }
            catch (FormatException)
            {
                return 1;
            }
            return 0;
        }

        /// <summary>
        /// The variable of the name given on the element of the CAD GUID given.
        /// </summary>
        public int GetVariable(SrvDataFilter AFilter, ref ISrvVariableData AData)
        {
            if (AFilter.Kind != "Variable1") return 1;
            AData = Element(Convert.ToString(AFilter.Values[1]))?.Variable(Convert.ToString(AFilter.Values[0]));
            return AData == null ? 1 : 0;
        }

        /// <summary>
        /// The formula with the quantity of each of the element's variables in place of its name;
        /// e.g. "L*B=" gives "5*2.5=".
        /// </summary>
        public int GetDistraughtFormula(SrvDataFilter AFilter, ref string AFormula)
        {
            if (!IsFormulaFilter(AFilter)) return 1;
            SrvTopologyData element = Element(Convert.ToString(AFilter.Values[2]));
            if (element == null) return 1;
            AFormula = element.Distraught(Convert.ToString(AFilter.Values[1]));
            return 0;
        }

        private bool IsFormulaFilter(SrvDataFilter AFilter) =>
            Evaluated && AFilter.Kind == "FormulaValue" && string.Equals(Convert.ToString(AFilter.Values[0]), Project.PjNr, StringComparison.OrdinalIgnoreCase);

        /// <summary>
        /// The topology whose CAD link is the element of the GUID given.
        /// </summary>
        private SrvTopologyData Element(string ACadElemKeyGuid) =>
            Guid.TryParse(ACadElemKeyGuid, out Guid guid) ? TopologyList.Find(t => t.CadLink is SrvCadLinkGuid link && link.GUID == guid) : null;
    }

    public class SrvProject
    {
        public string PjNr { get; set; } = "";
        public string PjBez { get; set; } = "";
        public string Projektdirectory { get; set; } = "";

        /// <summary>
        /// The kind of project; "P" for a model project.
        /// </summary>
        public string PjTyp { get; set; } = "P";
    }

    public class SrvProjectInfo
    {
        public TCadInterface CadInterface { get; set; }
    }

    /// <summary>
    /// The records a query found, read one after the other.
    /// </summary>
    public class SrvDataSet
    {
        private readonly SrvProjectData project;
        private readonly int version;
        private readonly List<object> records;
        private int position = -1;

        internal SrvDataSet(SrvProjectData project, IEnumerable<object> records)
        {
            this.project = project;
            version = project?.Version ?? 0;
            this.records = records.ToList();
        }

        public int Count => records.Count;

        /// <summary>
        /// 0 while the records are current: the project was not evaluated again or changed since.
        /// </summary>
        public int Valid => project == null || project.Version == version ? 0 : 1;

        public SrvDataProxy First
        {
            get
            {
                position = -1;
                return Next;
            }
        }

        public SrvDataProxy Next
        {
            get
            {
                if (position < records.Count) position++;
                return position < records.Count ? new SrvDataProxy(records[position]) : null;
            }
        }
    }

    public class SrvDataProxy
    {
        internal SrvDataProxy(object data)
        {
            Data = data;
        }

        public bool Empty => Data == null;

        public object Data { get; }
    }

    /// <summary>
    /// A topology (a locality of the model) with its texts, costs, CAD link and variables.
    /// </summary>
    public class SrvTopologyData
    {
        private readonly string shownVariable;

        public SrvTopologyData(int AID, string ACode, string AText)
        {
            Topology.ID = AID;
            Topology.Code = ACode;
            Texte.IdBezug = AID;
            Texte.Text = AText;
            Costs.IdLkt = AID;
        }

        private SrvTopologyData(SrvTopologyData source, string varName)
        {
            Topology = source.Topology;
            Texte = source.Texte;
            Costs = source.Costs;
            CadLink = source.CadLink;
            VariableList = source.VariableList;
            shownVariable = varName;
        }

        public SrvTopology Topology { get; } = new SrvTopology();
        public SrvTexte Texte { get; } = new SrvTexte();
        public SrvTopologyCosts Costs { get; } = new SrvTopologyCosts();
        public SrvCadLinkCommon CadLink { get; set; }
        public List<SrvVariableData> VariableList { get; } = new List<SrvVariableData>();

        /// <summary>
        /// Adds a variable: its name, quantity, unit and formula.
        /// </summary>
        public SrvVariableData AddVariable(string AName, double AMenge, string AEinheit, string AFormel)
        {
            var data = new SrvVariableData();
            data.Variable.ID = VariableList.Count + 1;
            data.Variable.IdBezug = Topology.ID;
            data.Variable.Name = AName;
            data.Variable.Menge = AMenge;
            data.Variable.Einheit = AEinheit;
            data.Statement.IdBezug = data.Variable.ID;
            data.Statement.Formel = AFormel;
            VariableList.Add(data);
            return data;
        }

        internal SrvTopologyData Showing(string varName) => new SrvTopologyData(this, varName);

        public int Variables(ref SrvDataSet ADataSet)
        {
            ADataSet = new SrvDataSet(null, VariableList.Where(v => string.IsNullOrEmpty(shownVariable) || NameIs(v, shownVariable)));
            return 0;
        }

        /// <summary>
        /// The variable of the name given, when the value given is this topology's id.
        /// </summary>
        public int GetVariable(SrvDataFilter AFilter, ref ISrvVariableData AData)
        {
            if (AFilter.Kind != "Variable2" || Convert.ToInt32(AFilter.Values[1]) != Topology.ID) return 1;
            AData = Variable(Convert.ToString(AFilter.Values[0]));
            return AData == null ? 1 : 0;
        }

        internal SrvVariableData Variable(string name) => VariableList.Find(v => NameIs(v, name));

        private static bool NameIs(SrvVariableData data, string name) => string.Equals(data.Variable.Name, name.Trim(), StringComparison.OrdinalIgnoreCase);

        private static readonly Regex Identifier = new Regex(@"(?<![\w.])[\p{L}_]\w*\b(?!\s*\()");

        /// <summary>
        /// The value of a formula over this topology's variables; a trailing "=" is left out. An
        /// unknown name throws ArgumentException, a malformed formula FormatException.
        /// </summary>
        internal double Compute(string formula)
        {
            var engine = new VariableEngine(this);
            return Convert.ToDouble(engine.Parse(formula.Trim().TrimEnd('=')).Evaluate(), CultureInfo.InvariantCulture);
        }

        internal string Distraught(string formula) =>
            Identifier.Replace(formula, m => Variable(m.Value)?.Variable.Menge.ToString("R", CultureInfo.InvariantCulture) ?? m.Value);

        private sealed class VariableEngine : bp_CalcEngine.CalcEngine
        {
            private readonly SrvTopologyData topology;

            public VariableEngine(SrvTopologyData topology)
            {
                this.topology = topology;
            }

            public override object GetExternalObject(string identifier) => topology.Variable(identifier)?.Variable.Menge;
        }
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

    public class SrvTopologyCosts
    {
        public int IdLkt { get; set; }
        public decimal AktuellGP { get; set; }
        public decimal SchaetzGP { get; set; }
        public decimal VergabeGP { get; set; }
        public decimal PrognoseGP { get; set; }
        public decimal AbrechnungGP { get; set; }
        public decimal AktuellSum { get; set; }
        public decimal SchaetzSum { get; set; }
        public decimal VergabeSum { get; set; }
        public decimal PrognoseSum { get; set; }
        public decimal AbrechnungSum { get; set; }
    }

    public interface ISrvVariableData
    {
        SrvVariable Variable { get; }
        SrvPropertyValue Statement { get; }
        SrvTexte Texte { get; }
        SrvCadLinkCommon CadLink { get; }
    }

    /// <summary>
    /// A variable of a topology: its values and the formula (statement) it is computed by.
    /// </summary>
    public class SrvVariableData : ISrvVariableData
    {
        public SrvVariable Variable { get; } = new SrvVariable();
        public SrvPropertyValue Statement { get; } = new SrvPropertyValue();
        public SrvTexte Texte { get; } = new SrvTexte();
        public SrvCadLinkCommon CadLink { get; set; }
    }

    public class SrvVariable
    {
        public int ID { get; set; }
        public int IdBezug { get; set; }
        public string KzBezug { get; set; } = "";
        public string Typ { get; set; } = "";
        public string Name { get; set; } = "";
        public double Menge { get; set; }
        public int ProjektEckwert { get; set; }
        public int Status { get; set; }
        public string Einheit { get; set; } = "";
        public SrvIdCad IdCad { get; } = new SrvIdCad();
        public int SzBezug { get; set; }
        public int IdEinheit { get; set; }
        public string DatenTyp { get; set; } = "";
        public string KzCalc { get; set; } = "";
    }

    public class SrvPropertyValue
    {
        public int IdBezug { get; set; }
        public string KzBezug { get; set; } = "";
        public int IdTeilmenge { get; set; }
        public string Formel { get; set; } = "";
    }

    /// <summary>
    /// The link of a topology or variable to its CAD element: the element's type and its drawing.
    /// </summary>
    public class SrvCadLinkCommon
    {
        public int IdElementTyp { get; set; }
        public string Drawing { get; set; } = "";
    }

    /// <summary>
    /// A link to an element that has no GUID.
    /// </summary>
    public class SrvCadLink : SrvCadLinkCommon
    {
    }

    /// <summary>
    /// A link to an element by its GUID.
    /// </summary>
    public class SrvCadLinkGuid : SrvCadLinkCommon
    {
        public Guid GUID { get; set; }
    }
}
