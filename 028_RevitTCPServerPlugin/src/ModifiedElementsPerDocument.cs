using System.Collections.Generic;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// The ids of the elements that were modified, added or deleted in one document since the
    /// client last asked (LIST_CHANGED_OBJECTS). The document is named by its upper-cased path.
    /// </summary>
    public class ModifiedElementsPerDocument
    {
        public string filePath;
        public List<int> modifiedElementIds = new List<int>();
        public List<int> addedElementIds = new List<int>();
        public List<int> deletedElementIds = new List<int>();

        public ModifiedElementsPerDocument(string filePath)
        {
            this.filePath = filePath;
        }
    }
}
