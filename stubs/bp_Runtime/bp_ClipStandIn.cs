// Stand-in for bp_Clip of the outside runtime component bp_Runtime, the clipboard the suite's
// programs share. This one is shared within one process: every bp_Clip of the process sees the
// same storage areas.
namespace bp_Runtime
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    [ProgId("bp_Runtime.bp_Clip")]
    public class bp_ClipStandIn : bp_Clip
    {
        /// <summary>
        /// One entry per storage area, as the last SetData on that area left it.
        /// </summary>
        private static readonly Dictionary<enumCLIP_StorageArea, bp_ClipStandIn> areas = new Dictionary<enumCLIP_StorageArea, bp_ClipStandIn>();

        /// <summary>
        /// Separates the IDs of an ID list.
        /// </summary>
        private const char IdSeparator = (char)158;

        private string plainText = "";

        public string sModul { get; set; } = "";
        public string sTag { get; set; } = "";
        public string sFile { get; set; } = "";
        public string sIDList { get; set; } = "";
        public enumCLIP_Action eAction { get; set; }

        /// <summary>
        /// Stores the current entry in the area, in place of what the area held.
        /// </summary>
        public void SetData(ref enumCLIP_StorageArea eStorageArea)
        {
            var entry = new bp_ClipStandIn();
            entry.CopyFrom(this);
            lock (areas)
            {
                areas[eStorageArea] = entry;
            }
        }

        /// <summary>
        /// Makes the area's entry the current one, an empty entry if the area holds none, and
        /// returns its module.
        /// </summary>
        public string GetData(ref enumCLIP_StorageArea eStorageArea)
        {
            bp_ClipStandIn entry;
            lock (areas)
            {
                if (!areas.TryGetValue(eStorageArea, out entry)) entry = new bp_ClipStandIn();
            }
            CopyFrom(entry);
            return sModul;
        }

        /// <summary>
        /// Empties the area of the same number; BP_CLIP_DELETE_ALL empties every area.
        /// </summary>
        public void Clear(ref enumCLIP_DeleteArea eStorageArea)
        {
            lock (areas)
            {
                if (eStorageArea == enumCLIP_DeleteArea.BP_CLIP_DELETE_ALL)
                    areas.Clear();
                else
                    areas.Remove((enumCLIP_StorageArea)eStorageArea);
            }
        }

        /// <summary>
        /// Sets the plain text of the current entry, stored and loaded with it.
        /// </summary>
        public void PlainText(ref string sText)
        {
            plainText = sText ?? "";
        }

        public int GetIDCount(ref string sIDList)
        {
            return (sIDList ?? "").Split(new[] { IdSeparator }, StringSplitOptions.RemoveEmptyEntries).Length;
        }

        /// <summary>
        /// True when the system clipboard holds the current entry's plain text.
        /// </summary>
        public bool IsPlainTextLikeClipboard()
        {
            return Clipboard.ContainsText() && Clipboard.GetText() == plainText;
        }

        private void CopyFrom(bp_ClipStandIn entry)
        {
            sModul = entry.sModul;
            sTag = entry.sTag;
            sFile = entry.sFile;
            sIDList = entry.sIDList;
            eAction = entry.eAction;
            plainText = entry.plainText;
        }
    }
}
