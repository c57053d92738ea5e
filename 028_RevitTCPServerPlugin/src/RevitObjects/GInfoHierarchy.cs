/*
 * Describes a level hierarchy as XML. A Hierarchy root wraps one Levels element, which lists Level
 * elements. Each Level holds Item entries that point to CAD objects by handle and level id. The
 * GInfoLevels wrapper produces the nested Levels and Level shape, and RevitObjects reuses that
 * wrapper directly.
 */
using System.Xml.Serialization;

namespace RevitObjects
{
    #region GInfoHierarchy
    [XmlRoot("Hierarchy")]
    public class GInfoHierarchy
    {
        [XmlElement("Levels")]
        public GInfoLevels LevelList;
    }
    #endregion

    #region GInfoLevels
    public class GInfoLevels
    {
        [XmlElement("Level")]
        public GInfoLevel[] LevelList;
    }
    #endregion

    #region GInfoLevel
    public class GInfoLevel
    {
        [XmlElement("Item")]
        public GInfoItem[] ItemList;

        [XmlAttribute("Name")]
        public string name;

        [XmlAttribute("LEVEL_ID")]
        public int levelID;

        public GInfoLevel() { }

        /// <summary>
        /// Leaves levelID at 0 and ItemList null.
        /// </summary>
        public GInfoLevel(string name)
        {
            this.name = name;
        }

        public GInfoLevel(string name, int levelID)
        {
            this.name = name;
            this.levelID = levelID;
        }
    }
    #endregion

    #region GInfoItem
    public class GInfoItem
    {
        [XmlAttribute("CAD_OBJECT")]
        public string cadObject;

        [XmlAttribute("CAD_HANDLE")]
        public int cadHandle;

        /// <summary>
        /// Each item carries its own LEVEL_ID; neither constructor sets it, so it stays 0 unless
        /// assigned.
        /// </summary>
        [XmlAttribute("LEVEL_ID")]
        public int levelID;

        public GInfoItem() { }

        public GInfoItem(int cadHandle)
        {
            this.cadHandle = cadHandle;
        }

        public GInfoItem(int cadHandle, string cadObject)
        {
            this.cadHandle = cadHandle;
            this.cadObject = cadObject;
        }
    }
    #endregion
}
