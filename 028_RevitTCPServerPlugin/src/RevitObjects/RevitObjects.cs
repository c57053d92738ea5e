/*
 * Defines the document the plugin serializes. Its RevitObjects root has attributes for output
 * type, error text and code, timing, host and plugin versions, and paths. Its child elements carry
 * whichever payloads a result needs: Revit elements with parameters, CAD object trees and
 * statuses, levels, open documents, features, changed id sets, picture data and per-element
 * errors. Null arrays and objects are omitted, so every payload is optional. The constructors fill
 * the header fields and start IsCompleted as false, and CountDescendants measures the
 * GInfoCADObject tree.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;

namespace RevitObjects
{
    /// <summary>
    /// This stores unique Revit object data. It is then serialized to ICAD.
    /// </summary>
    #region Class ==> RevitObjects
    [XmlRoot("RevitObjects")]
    public class RevitObjects
    {
        /// <summary>
        /// Select, Highlight, Filter, Zoom, Sync, etc.
        /// </summary>
        [XmlAttribute("RevitOutputType")]
        public string revitOutputType;

        /// <summary>
        /// Text value for warning or error message that will be displayed in iCAD
        /// </summary>
        [XmlAttribute("ErrorMessage")]
        public string errorMessage;

        /// <summary>
        /// Integer representing error state of command completion
        /// </summary>
        [XmlAttribute("ErrorCode")]
        public int errorCode;

        /// <summary>
        /// This is written as an int attribute and is 0 unless set; only one constructor takes it
        /// as an argument.
        /// </summary>
        [XmlAttribute("ElapsedTimeInMilliseconds")]
        public int elapsedTimeInMilliseconds;

        /// <summary>
        /// Revit objects; represents all requested Revit elements
        /// </summary>
        [XmlElement("RevitObject")]
        public RevitObject[] RevitObjectList;

        /// <summary>
        /// RevitVersion, RevitFlavour and RevitBuild are stored exactly as the constructors receive
        /// them, with no parsing.
        /// </summary>
        [XmlAttribute("RevitVersion")]
        public string revitVersion;

        [XmlAttribute("RevitFlavour")]
        public string revitFlavour;

        [XmlAttribute("RevitBuild")]
        public string revitBuild;

        /// <summary>
        /// Version of current Revit plugin
        /// </summary>
        [XmlAttribute("PluginVersion")]
        public string pluginVersion;

        /// <summary>
        /// Current path of plugin
        /// </summary>
        [XmlAttribute("PluginPath")]
        public string pluginPath;

        /// <summary>
        /// Revit data returned from mapped cad symbols, in XML format
        /// </summary>
        [XmlElement("GInfoCADObject")]
        public GInfoCADObject[] GInfoTypenList;

        /// <summary>
        /// These are repeated GInfoCADStatus elements directly under the root, one per entry, with
        /// no wrapper element.
        /// </summary>
        [XmlElement("GInfoCADStatus")]
        public GInfoCADStatus[] GInfoCADStatusList;

        [XmlAttribute("ImageTargetFilePath")]
        public string imageTargetFilePath;

        /// <summary>
        /// This bool attribute is always emitted; every constructor sets it to false, so true
        /// appears only when set afterwards.
        /// </summary>
        [XmlAttribute("IsCompleted")]
        public bool IsCompleted;

        /// <summary>
        /// A single wrapper element whose own array supplies the repeated RevitPluginFeature
        /// children.
        /// </summary>
        [XmlElement("RevitPluginFeatures")]
        public RevitPluginFeatures featureList;

        /// <summary>
        /// All documents currently open in Revit
        /// </summary>
        [XmlElement("RevitDocuments")]
        public RevitDocuments documentList;

        /// <summary>
        /// List of node ids that have been changed
        /// </summary>
        [XmlElement("ModifiedIds")]
        public ModifiedIds ModifiedIdList;

        /// <summary>
        /// List of node ids that have been added
        /// </summary>
        [XmlElement("AddedIds")]
        public AddedIds AddedIdList;

        /// <summary>
        /// List of node ids that have been deleted
        /// </summary>
        [XmlElement("DeletedIds")]
        public DeletedIds DeletedIdList;

        /// <summary>
        /// This is the same GInfoLevels wrapper GInfoHierarchy uses, so levels appear as a Levels
        /// element containing Level elements.
        /// </summary>
        [XmlElement("Levels")]
        public GInfoLevels LevelList;

        /// <summary>
        /// The wrapper holds PicData entries, each pairing a CAD id with a string payload.
        /// </summary>
        [XmlElement("PicsData")]
        public PicsData PicsDataList;

        /// <summary>
        /// Revit file path
        /// </summary>
        [XmlAttribute("FilePath")]
        public string filePath;

        [XmlAttribute("Alias")]
        public string alias;

        /// <summary>
        /// No constructor sets StatusSync, StatusCADShot or JustLoaded, so they are omitted until
        /// assigned.
        /// </summary>
        [XmlAttribute("StatusSync")]
        public string statusSync;

        [XmlAttribute("StatusCADShot")]
        public string statusCADShot;

        [XmlAttribute("JustLoaded")]
        public string justLoaded;
        
        /// <summary>
        /// Reuses the element type and element name RevitCommand uses for its element list.
        /// </summary>
        [XmlElement("RevitElementToBeChangedOrShown")]
        public RevitElementToBeChangedOrShown[] RevitElementToBeChangedList;
        
        /// <summary>
        /// Error message where this error instance is associated with an/multiple element(s)
        /// </summary>
        [XmlElement("ErrorMessage")]
        public ErrorMessage[] ErrorMessageList;

        /// <summary>
        /// The parameterless form that XmlSerializer requires; it leaves every header field at its
        /// default.
        /// </summary>
        public RevitObjects() {
            IsCompleted = false;
        }

        /// <summary>
        /// Header that also records an image target path; elapsed time starts at 0 and filePath
        /// stays null.
        /// </summary>
        public RevitObjects(string revitOutputType, string errorMessage, string revitVersion, string revitFlavour, string revitBuild, string pluginVersion, string imageTargetFilePath, string pluginPath, int errorCode) {
            this.revitOutputType = revitOutputType;
            this.errorMessage = errorMessage;
            elapsedTimeInMilliseconds = 0;            
            this.revitVersion = revitVersion;
            this.revitFlavour = revitFlavour;
            this.revitBuild = revitBuild;
            this.pluginVersion = pluginVersion;
            IsCompleted = false;
            this.imageTargetFilePath = imageTargetFilePath;
            this.pluginPath = pluginPath;
            this.errorCode = errorCode;
        }

        /// <summary>
        /// The only constructor that takes the elapsed time; it leaves imageTargetFilePath and
        /// filePath null.
        /// </summary>
        public RevitObjects(string revitOutputType, string errorMessage, int elapsedTimeInMilliseconds, string revitVersion, string revitFlavour, string revitBuild, string pluginVersion, string pluginPath, int errorCode)
        {
            this.revitOutputType = revitOutputType;
            this.errorMessage = errorMessage;
            this.elapsedTimeInMilliseconds = elapsedTimeInMilliseconds;
            this.revitVersion = revitVersion;
            this.revitFlavour = revitFlavour;
            this.revitBuild = revitBuild;
            this.pluginVersion = pluginVersion;
            IsCompleted = false;
            this.pluginPath = pluginPath;
            this.errorCode = errorCode;
        }

        /// <summary>
        /// Has the same argument count as the image-path constructor, but its trailing string after
        /// errorCode selects this overload, which stores that string as filePath.
        /// </summary>
        public RevitObjects(string revitOutputType, string errorMessage, string revitVersion, string revitFlavour, string revitBuild, string pluginVersion, string pluginPath, int errorCode, string filePath)
        {
            this.revitOutputType = revitOutputType;
            this.errorMessage = errorMessage;
            elapsedTimeInMilliseconds = 0;
            this.revitVersion = revitVersion;
            this.revitFlavour = revitFlavour;
            this.revitBuild = revitBuild;
            this.pluginVersion = pluginVersion;
            IsCompleted = false;
            this.pluginPath = pluginPath;
            this.errorCode = errorCode;
            this.filePath = filePath;
        }

         /// <summary>
         /// Plain header with pluginPath as its only path; elapsed time starts at 0 and both other
         /// paths stay null.
         /// </summary>
         public RevitObjects(string revitOutputType, string errorMessage, string revitVersion, string revitFlavour, string revitBuild, string pluginVersion, string pluginPath, int errorCode)
        {
            this.revitOutputType = revitOutputType;
            this.errorMessage = errorMessage;
            elapsedTimeInMilliseconds = 0;            
            this.revitVersion = revitVersion;
            this.revitFlavour = revitFlavour;
            this.revitBuild = revitBuild;
            this.pluginVersion = pluginVersion;
            IsCompleted = false;
            this.pluginPath = pluginPath;
            this.errorCode = errorCode;
        }

        /// <summary>
        /// Counts GInfoCADObject nodes in the top three levels only: each top entry, each of its
        /// children and each grandchild, and deeper nodes are not visited. For example, two top
        /// objects, the first with three children of which one has two children, give 2 + 3 + 2 =
        /// 7. A null or empty list returns 0.
        /// </summary>
        public int CountDescendants()
         {
            int count = 0;

            if (GInfoTypenList != null && GInfoTypenList.Length > 0)
            {
                for (int i = 0; i < GInfoTypenList.Length; i++)
                {
                    // A top-level entry counts even when it has no children.
                    count++;

                    if (GInfoTypenList[i].children != null && GInfoTypenList[i].children.Length > 0)
                    {
                        for (int j = 0; j < GInfoTypenList[i].children.Length; j++)
                        {
                            count++;

                            // Null or empty child arrays are skipped, so such branches add nothing
                            // rather than being indexed.
                            if (GInfoTypenList[i].children[j].children != null && GInfoTypenList[i].children[j].children.Length > 0)
                            {
                                for (int k = 0; k < GInfoTypenList[i].children[j].children.Length; k++)
                                {
                                    count++;
                                }
                            }
                        }
                    }
                }
            }
            return count;
        }
    }
    #endregion

    #region RevitDocuments
    /// <summary>
    /// Wraps the document array so each open document appears as a RevitDocument element inside one
    /// RevitDocuments element.
    /// </summary>
    public class RevitDocuments
    {
        [XmlElement("RevitDocument")]
        public RevitDocument[] documents;
    }
    #endregion

    #region RevitPluginFeatures
    public class RevitPluginFeatures
    {
        [XmlElement("RevitPluginFeature")]
        public RevitPluginFeature[] features;
    }
    #endregion

    #region ModifiedIds
    /// <summary>
    /// ModifiedIds, AddedIds and DeletedIds each wrap an int array; for example, ModifiedIds
    /// contains one ModifiedId element per id.
    /// </summary>
    public class ModifiedIds
    {
        [XmlElement("ModifiedId")]
        public int[] ModifiedIdList;
    }
    #endregion

    #region AddedIds
    public class AddedIds
    {
        [XmlElement("AddedId")]
        public int[] AddedIdList;
    }
    #endregion

    #region DeletedIds
    public class DeletedIds
    {
        [XmlElement("DeletedId")]
        public int[] DeletedIdList;
    }
    #endregion

    #region PicData
    public class PicsData
    {
        [XmlElement("PicData")]
        public PicData[] picDatas;
    }
    #endregion

    #region RevitObject
    /// <summary>
    /// Holds one Revit element: its id, guid, type and category names as attributes, and its
    /// parameters as repeated RevitObjectParameter elements.
    /// </summary>
    public class RevitObject
    {
        [XmlElement("RevitObjectParameter")]
        public RevitObjectParameter[] parameters;

        [XmlAttribute("ID")]
        public int ID;

        [XmlAttribute("Guid")]
        public string guid;

        [XmlAttribute("TypeName")]
        public string typeName;

        [XmlAttribute("CategoryName")]
        public string categoryName;

        public RevitObject() { }

        public RevitObject(int ID, string guid, string typeName, string categoryName)
        {
            this.ID = ID;
            this.guid = guid;
            this.typeName = typeName;
            this.categoryName = categoryName;
        }
    }
    #endregion

    #region RevitObjectParameter
    public class RevitObjectParameter
    {
        /// <summary>
        /// Attribute names in this class are lower camel case, unlike the capitalized names
        /// elsewhere, and XML matches names case-sensitively.
        /// </summary>
        [XmlAttribute("type")]
        public string type;

        [XmlAttribute("name")]
        public string name;

        [XmlAttribute("valueString")]
        public string valueString;

        [XmlAttribute("valueType")]
        public string valueType;

        [XmlAttribute("storageType")]
        public string storageType;

        /// <summary>
        /// Type, Instance, None
        /// </summary>
        [XmlAttribute("parameterType")]
        public string parameterType;

        /// <summary>
        /// This attribute is always emitted and is false unless set.
        /// </summary>
        [XmlAttribute("isReadOnly")]
        public bool isReadOnly;

        public RevitObjectParameter() { }

        public RevitObjectParameter(string type, string name, string valueString, string valueType, string storageType, string parameterType, bool isReadOnly)
        {
            this.type = type;
            this.name = name;
            this.valueString = valueString;
            this.valueType = valueType;
            this.storageType = storageType;
            this.parameterType = parameterType;
            this.isReadOnly = isReadOnly;
        }
    }
    #endregion

    #region PicData
    /// <summary>
    /// Data is a string attribute and is omitted when null, as after the one-argument constructor.
    /// </summary>
    public class PicData
    {
        [XmlAttribute("CADID")]
        public int cadid;

        [XmlAttribute("Data")]
        public string data;

        public PicData() { }

        public PicData(int cadid)
        {
            this.cadid = cadid;
        }

        public PicData(int cadid,string data)
        {
            this.cadid = cadid;
            this.data = data;
        }
    }
    #endregion

    #region RevitPluginFeature
    public class RevitPluginFeature
    {
        [XmlAttribute("Name")]
        public string name;

        public RevitPluginFeature() { }

        public RevitPluginFeature(string name)
        {
            this.name = name;
        }
    }
    #endregion

    #region RevitDocument
    /// <summary>
    /// Lists one open document by path and marks whether it is the active one.
    /// </summary>
    public class RevitDocument
    {
        [XmlAttribute("Path")]
        public string path;

        [XmlAttribute("IsActive")]
        public bool isActive;

        public RevitDocument() { }

        public RevitDocument(string path, bool isActive)
        {
            this.path = path;
            this.isActive = isActive;
        }
    }
    #endregion

    #region Class ==> ErrorMessage
    /// <summary>
    /// Pairs one error text with the elements it concerns. The constructor leaves the element list
    /// null, so no ErrorElement children appear until it is filled. Its element name matches the
    /// root's ErrorMessage attribute, which is allowed because element and attribute names do not
    /// clash in XML.
    /// </summary>
    public class ErrorMessage {
        [XmlAttribute("Message")]
        public string message;

        [XmlElement("ErrorElement")]
        public ErrorElement[] elements;

        public ErrorMessage() { }

        public ErrorMessage(string message)
        {
            this.message = message;
        }
    }
    #endregion

    #region ErrorElement
    /// <summary>
    /// ID is a string here, while RevitObject uses an int ID.
    /// </summary>
    public class ErrorElement {
        [XmlAttribute("ID")]
        public string id;

        [XmlAttribute("Name")]
        public string name;

        [XmlAttribute("ParameterName")]
        public string parameterName;

        /// <summary>
        /// Always emitted as true or false; the shorter constructors leave it false.
        /// </summary>
        [XmlAttribute("IsTypeParameter")]
        public bool isTypeParameter;

        public ErrorElement() { }

        public ErrorElement(string id)
        {
            this.id = id;
        }

        public ErrorElement(string id, string name)
        {
            this.id = id;
            this.name = name;
        }

        public ErrorElement(string id, string name, string parameterName, bool isTypeParameter)
        {
            this.id = id;
            this.name = name;
            this.parameterName = parameterName;
            this.isTypeParameter = isTypeParameter;
        }
    }
    #endregion
}
