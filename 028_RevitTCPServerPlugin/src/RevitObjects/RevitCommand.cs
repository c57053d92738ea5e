using System;
using System.Xml.Serialization;

namespace RevitObjects
{
    /// <summary>
    /// This class is used to deserialize the XML command string from ICAD into this object
    /// </summary>
    #region Class ==> RevitCommand
    [XmlRoot("RevitCommand")]
    public class RevitCommand
    {
        /// <summary>
        /// Text value for warning or error message sent back to ICAD
        /// </summary>
        [XmlAttribute("Text")]
        public string text;

        /// <summary>
        /// FeldType
        /// eg. ProductTypes, Instances, Level
        /// </summary>
        [XmlAttribute("FeldType")]
        public string feldType;

        /// <summary>
        /// Path of file that should be opened, created, or synced
        /// </summary>
        [XmlAttribute("FilePath")]
        public string filePath;

        /// <summary>
        /// Path of target file or image to be save to 
        /// </summary>
        [XmlAttribute("ImageTargetFilePath")]
        public string imageTargetFilePath;

        /// <summary>
        /// Elements in Revit that need to manipulated in some way.
        /// Including the Element's Id, name of parameter to be changed, and new parameter value as a string
        /// </summary>
        [XmlElement("RevitElementToBeChangedOrShown")]
        public RevitElementToBeChangedOrShown[] RevitElementToBeChangedList;

        /// <summary>
        /// Each group names a CAD object and the parameters to fetch for it.
        /// </summary>
        [XmlElement("CADParamGroupList")]
        public CADParamGroup[] CADParamGroupList;

        [XmlAttribute("UDL")]
        public string udl;

        [XmlAttribute("User")]
        public string user;

        /// <summary>
        /// root, element, levelName
        /// All meaning related to what needs to be displayed in the "tree" like window
        /// that is structured according to levels
        /// </summary>
        [XmlAttribute("TreeLevel")]
        public string treeLevel;

        /// <summary>
        /// Name of level node
        /// </summary>
        [XmlAttribute("TreeNode")]
        public string treeNode;

        /// <summary>
        /// Kept as a string, not an int, so an empty or non-numeric id deserializes without
        /// failing.
        /// </summary>
        [XmlAttribute("TreeNodeCadID")]
        public string treeNodeCadID;

        /// <summary>
        /// A string, so callers must parse it. An empty or missing value is not turned into a
        /// number here.
        /// </summary>
        [XmlAttribute("MaxDepth")]
        public string maxDepth;

        /// <summary>
        /// infoYes, infoNo, frage
        /// </summary>
        [XmlAttribute("Alias")]
        public string alias;

        /// <summary>
        /// Int attributes default to 0 when absent from incoming XML.
        /// </summary>
        [XmlAttribute("StartNumber")]
        public int startNumber;

        [XmlAttribute("DisplayedNumbers")]
        public int displayedNumbers;

        [XmlAttribute("UserParam")]
        public string userParam;

        /// <summary>
        /// Parameterless constructor required by XmlSerializer for deserialization.
        /// </summary>
        public RevitCommand() { }

        public RevitCommand(string text)
        {
            this.text = text;
        }

        public RevitCommand(string text, string filePath)
        {
            this.text = text;
            this.filePath = filePath;
        }

        public RevitCommand(string text, string filePath, string imageTargetFilePath)
        {
            this.text = text;
            this.filePath = filePath;
            this.imageTargetFilePath = imageTargetFilePath;
        }

        /// <summary>
        /// Sets only text, file path and field type. The bool only tells this overload apart from
        /// the three-string one.
        /// </summary>
        public RevitCommand(string text, string filePath, string feldType, bool isWindowSelection)
        {
            this.text = text;
            this.filePath = filePath;
            this.feldType = feldType;
        }

        /// <summary>
        /// Picks the field type from the pick mode: room when true, wall otherwise.
        /// </summary>
        public RevitCommand(string text, bool isRoomPick)
        {
            this.text = text;

            if(isRoomPick) feldType = "REVITDBROOM";
            else feldType = "REVITDBWALL";
        }

        /// <summary>
        /// Same field type choice as the two-argument overload, plus the file path.
        /// </summary>
        public RevitCommand(string text, bool isRoomPick, string filePath)
        {
            this.text = text;

            if (isRoomPick) feldType = "REVITDBROOM";
            else feldType = "REVITDBWALL";

            this.filePath = filePath;
        }
    }
    #endregion

    #region CADParamGroup
    /// <summary>
    /// A CAD object name and the parameters to read for it.
    /// </summary>
    public class CADParamGroup
    {
        [XmlAttribute("CadObjectName")]
        public string cadObjectName;

        /// <summary>
        /// Parameters are repeated Parameter elements, while RevitElementToBeChangedOrShown uses
        /// the name Parameters for the same type.
        /// </summary>
        [XmlElement("Parameter")]
        public ParameterToGet[] ParametersToGetList;

        public CADParamGroup() { }

        public CADParamGroup(string cadObjectName)
        {
            this.cadObjectName = cadObjectName;
        }
    }
    #endregion

    #region Class ==> RevitElementToBeChangedOrShown
    /// <summary>
    /// One element addressed by its integer ID, with parameter changes, parameters to read, or an
    /// image target.
    /// </summary>
    public class RevitElementToBeChangedOrShown
    {
        /// <summary>
        /// Always written, as 0 when unset.
        /// </summary>
        [XmlAttribute("ID")]
        public int ID;

        [XmlAttribute("ImageTargetFilePath")]
        public string imageTargetFilePath;

        /// <summary>
        /// Each change is written as a RevitElementParameter element.
        /// </summary>
        [XmlElement("RevitElementParameter")]
        public RevitElementParameterToBeChanged[] RevitElementParameterToBeChangedList;

        [XmlElement("Parameters")]
        public ParameterToGet[] ParametersToGetList;

        public RevitElementToBeChangedOrShown() { }

        public RevitElementToBeChangedOrShown(int ID)
        {
            this.ID = ID;
        }

        public RevitElementToBeChangedOrShown(int ID, string imageTargetFilePath)
        {
            this.ID = ID;
            this.imageTargetFilePath = imageTargetFilePath;
        }
    }
    #endregion

    #region RevitElementParameterToBeChanged
    /// <summary>
    /// One parameter change. The new value travels as text and is converted by whoever applies it.
    /// </summary>
    public class RevitElementParameterToBeChanged
    {
        [XmlAttribute("ParameterToBeChanged")]
        public string parameterToBeChanged;

        [XmlAttribute("NewValueAsString")]
        public string newValueAsString;

        /// <summary>
        /// Left null, and so absent from the XML, by the two-argument constructor.
        /// </summary>
        [XmlAttribute("Type")]
        public string type;

        public RevitElementParameterToBeChanged() { }

        public RevitElementParameterToBeChanged(string parameterToBeChanged, string newValueAsString)
        {
            this.parameterToBeChanged = parameterToBeChanged;
            this.newValueAsString = newValueAsString;
        }

        public RevitElementParameterToBeChanged(string parameterToBeChanged, string newValueAsString, string type)
        {
            this.parameterToBeChanged = parameterToBeChanged;
            this.newValueAsString = newValueAsString;
            this.type = type;
        }
    }
    #endregion

    /// <summary>
    /// Name of one parameter to read.
    /// </summary>
    public class ParameterToGet
    {
        [XmlAttribute("Name")]
        public string name;

        public ParameterToGet() { }

        public ParameterToGet(string name)
        {
            this.name = name;
        }
    }
}
