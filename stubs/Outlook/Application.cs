// Stand-in for the mail program's automation server (ProgId Outlook.Application): a plain
// mailbox, one store with an inbox, a calendar and a contacts folder that holds a second contacts
// folder, as the suite walks it to offer the contact folders.
namespace Outlook
{
    using System.Collections.Generic;
    using System.Runtime.InteropServices;

    [ProgId("Outlook.Application"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class ApplicationStandIn
    {
        public NameSpace Session { get; } = new NameSpace();
    }

    public class NameSpace
    {
        public List<Folder> Folders { get; } = new List<Folder>();

        public NameSpace()
        {
            var store = new Folder("Persönlicher Ordner", null, 0);
            store.Add("Posteingang", 0);
            store.Add("Kalender", 1);
            store.Add("Kontakte", 2).Add("Firmenkontakte", 2);
            Folders.Add(store);
        }
    }

    public class Folder
    {
        internal Folder(string name, Folder parent, int defaultItemType)
        {
            Name = name;
            FolderPath = (parent == null ? "\\\\" : parent.FolderPath + "\\") + name;
            DefaultItemType = defaultItemType;
        }

        public string Name { get; }

        /// <summary>
        /// The folder's path from the store down, as \\Store\Folder\Subfolder.
        /// </summary>
        public string FolderPath { get; }

        /// <summary>
        /// The kind of item the folder holds: 0 mail, 1 appointments, 2 contacts.
        /// </summary>
        public int DefaultItemType { get; }

        public List<Folder> Folders { get; } = new List<Folder>();

        internal Folder Add(string name, int defaultItemType)
        {
            var folder = new Folder(name, this, defaultItemType);
            Folders.Add(folder);
            return folder;
        }
    }
}
