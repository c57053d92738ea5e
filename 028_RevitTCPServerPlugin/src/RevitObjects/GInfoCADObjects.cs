/*
 * Defines XML-serializable classes for CAD object records, their field entries, unit formatting
 * options and per-handle status. XmlSerializer attributes map each public field to an element or
 * attribute name. A GInfoCADObjects root holds a flat list of GInfoCADObject elements. Each object
 * carries its GInfoFeld entries and may nest further GInfoCADObject children, so a tree of any
 * depth round-trips. Every class has a parameterless constructor for XmlSerializer to use when
 * reading, and GInfoCADObject can also render itself alone as an XML string.
 */
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace RevitObjects
{
    #region Class ==> GInfoCADObjects
    [XmlRoot("GInfoCADObjects")]
    public class GInfoCADObjects
    {
        /// <summary>
        /// XmlElement on an array writes each entry as a sibling GInfoCADObject element directly
        /// under the root, with no wrapping list element; a null array writes nothing.
        /// </summary>
        [XmlElement("GInfoCADObject")]
        public GInfoCADObject[] GInfoTypenList;

        /// <summary>
        /// An int attribute is always written, so it appears as 0 when never assigned.
        /// </summary>
        [XmlAttribute("ElapsedTimeInMilliseconds")]
        public int elapsedTimeInMilliseconds;
    }
    #endregion

    #region Class ==> GInfoCADObject
    /// <summary>
    /// With no XmlRoot, serializing this class alone, as ConvertToString does, uses the class name
    /// as the root element, the same name it carries inside GInfoCADObjects.
    /// </summary>
    public class GInfoCADObject
    {
        [XmlElement("GInfoFeld")]
        public GInfoFeld[] parameters;

        /// <summary>
        /// This field is recursive: children are written as GInfoCADObject elements nested inside
        /// this one, and each of them may hold children of its own.
        /// </summary>
        [XmlElement("GInfoCADObject")]
        public GInfoCADObject[] children;

        [XmlAttribute("CAD_OBJECT")]
        public string cadObject;

        [XmlAttribute("TYPENGRUPPE")]
        public string typenGruppe;

        [XmlAttribute("TYPENGRUPPE_EN")]
        public string typenGruppe_en;

        /// <summary>
        /// A value-type attribute is always emitted, and is 0 when unassigned, for example after
        /// the single-string constructor.
        /// </summary>
        [XmlAttribute("CAD_HANDLE")]
        public int cadHandle;

        [XmlAttribute("CAD_GUID")]
        public string cadGUID;

        [XmlAttribute("ObjectName")]
        public string objectName;

        public GInfoCADObject() { }

        public GInfoCADObject(int cadHandle, string cadGUID, string cadObject, string typenGruppe, string typenGruppe_en, string objectName)
        {
            this.cadHandle = cadHandle;
            this.cadGUID = cadGUID;
            this.cadObject = cadObject;
            this.typenGruppe = typenGruppe;
            this.typenGruppe_en = typenGruppe_en;
            this.objectName = objectName;
        }

        /// <summary>
        /// This constructor leaves the handle at 0 and the GUID, object name, fields and children
        /// null.
        /// </summary>
        public GInfoCADObject(string cadObject)
        {
            this.cadObject = cadObject;

            // Null string attributes are left out of the XML, so empty strings here make
            // TYPENGRUPPE and TYPENGRUPPE_EN appear as empty attributes instead.
            this.typenGruppe = "";
            this.typenGruppe_en = "";
        }

        /// <summary>
        /// Serializes only this object, including its fields and nested children, into a UTF-8 XML
        /// string.
        /// </summary>
        public string ConvertToString()
        {
            string s = "";
            XmlSerializer myXmlSerializer = new XmlSerializer(typeof(GInfoCADObject));
            MemoryStream memoryStream = new MemoryStream();
            // Encoding.UTF8 writes a byte-order mark at the start of the stream, which the
            // decoding step below keeps.
            XmlTextWriter myXmlTestWriter = new XmlTextWriter(memoryStream, System.Text.Encoding.UTF8);
            myXmlSerializer.Serialize(myXmlTestWriter, this);
            memoryStream = (MemoryStream)myXmlTestWriter.BaseStream;
            System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
            // UTF8Encoding.GetString does not strip the mark, so index 0 of the result holds the
            // character U+FEFF.
            s = encoding.GetString(memoryStream.ToArray());

            s = s.Substring(1); //don't remove; this is to remove the spot above the result

            return s;
        }
    }
    #endregion

    #region Class ==> GInfoFeld
    /// <summary>
    /// Holds one field of a CAD object, written entirely as attributes of a GInfoFeld element.
    /// </summary>
    public class GInfoFeld
    {
        [XmlAttribute("CAD_PROPERTY")]
        public string cadProperty;

        [XmlAttribute("EIGENSCHAFT")]
        public string eigenschaft;

        [XmlAttribute("EIGENSCHAFT_EN")]
        public string eigenschaft_en;

        [XmlAttribute("FELD")]
        public string feld;

        [XmlAttribute("FELDART")]
        public string feldart;

        /// <summary>
        /// The length is always emitted, and is 0 when not passed in.
        /// </summary>
        [XmlAttribute("LAENGE")]
        public int laenge;

        [XmlAttribute("READONLY")]
        public bool readOnly;

        [XmlAttribute("VALUE")]
        public string value;

        /// <summary>
        /// The constructor never sets ParameterID, ParameterGUID or DisplayUnitType, so these stay
        /// null and are omitted unless assigned afterwards.
        /// </summary>
        [XmlAttribute("ParameterID")]
        public string parameterID;

        [XmlAttribute("ParameterGUID")]
        public string parameterGUID;

        [XmlAttribute("DisplayUnitType")]
        public string displayUnitType;

        public GInfoFeld() { }

        public GInfoFeld(string cadProperty, string eigenschaft, string eigenschaft_en, string feld, string feldart, int laenge, bool readOnly, string value)
        {
            this.cadProperty = cadProperty;
            this.eigenschaft = eigenschaft;
            this.eigenschaft_en = eigenschaft_en;
            this.feld = feld;
            this.feldart = feldart;
            this.laenge = laenge;
            this.readOnly = readOnly;
            this.value = value;

            // A null value becomes an empty string so VALUE is always written; the other string
            // arguments are stored as given, including null.
            if (this.value == null) this.value = "";
        }
    }
    #endregion

    #region Class ==> ProjectUnit
    /// <summary>
    /// Holds three string attributes plus repeated FormatOption child elements with no wrapper; the
    /// constructor leaves the list null until a caller assigns it.
    /// </summary>
    public class ProjectUnit
    {
        [XmlAttribute("DecimalSymbolType")]
        public string decimalSymbolType;

        [XmlAttribute("DigitGroupingAmount")]
        public string digitGroupingAmount;

        [XmlAttribute("DigitGroupingSymbolType")]
        public string digitGroupingSymbolType;

        [XmlElement("FormatOption")]
        public FormatOption[] FormatOptionList;

        public ProjectUnit() { }

        public ProjectUnit(string decimalSymbolType, string digitGroupingAmount, string digitGroupingSymbolType)
        {
            this.decimalSymbolType = decimalSymbolType;
            this.digitGroupingAmount = digitGroupingAmount;
            this.digitGroupingSymbolType = digitGroupingSymbolType;
        }
    }
    #endregion

    #region Class ==> FormatOption
    public class FormatOption
    {
        [XmlAttribute("Group")]
        public string group;

        [XmlAttribute("IsReadOnly")]
        public bool isReadOnly;

        [XmlAttribute("Name")]
        public string name;

        /// <summary>
        /// XmlSerializer writes a double in culture-independent form, for example 0.01 with a dot
        /// whatever the machine locale.
        /// </summary>
        [XmlAttribute("Rounding")]
        public double rounding;

        [XmlAttribute("Units")]
        public string units;

        [XmlAttribute("UnitSymbol")]
        public string unitSymbol;

        public FormatOption() { }

        public FormatOption(string group, bool isReadOnly, string name, double rounding, string units, string unitSymbol)
        {
            this.group = group;
            this.isReadOnly = isReadOnly;
            this.name = name;
            this.rounding = rounding;
            this.units = units;
            this.unitSymbol = unitSymbol;
        }
    }
    #endregion

    #region Class ==> GInfoCADStatus
    /// <summary>
    /// Pairs a CAD handle with an integer status code as two attributes; RevitObjects carries a
    /// list of these.
    /// </summary>
    public class GInfoCADStatus
    {
        [XmlAttribute("CAD_HANDLE")]
        public int cadHandle;

        [XmlAttribute("CAD_Status")]
        public int cadStatus;

        public GInfoCADStatus() { }

        public GInfoCADStatus(int cadHandle, int cadStatus)
        {
            this.cadHandle = cadHandle;
            this.cadStatus = cadStatus;
        }
    }
    #endregion
}
