// Stand-in for clsCreaProj of the outside component bp_CreateProjekt (a VB6 dialog that creates a
// project in a structure, not to be had). Plain: no project is created (CreateProjekt answers 0)
// and no rights are set. The interface GUID is the stand-in's own.
namespace bp_CreateProjekt
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("4A1D7E52-8F3B-4C69-9E04-7B2C5D8A3F15"), CoClass(typeof(clsCreaProjClass))]
    public interface clsCreaProj
    {
        int StrukFilterID { get; set; }

        /// <summary>
        /// Whether the new project's rights were put into the rights table of the caller.
        /// </summary>
        bool bSetBerechtigungenInDic { get; }

        /// <summary>
        /// Creates a project in the structure; its id, or 0 when none was created.
        /// </summary>
        int CreateProjekt(int lStrukFilterID);

        /// <summary>
        /// The call parameters of the project created last, for the caller to hand on.
        /// </summary>
        string OutAufrufparameter { get; }
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class clsCreaProjClass : clsCreaProj
    {
        public int StrukFilterID { get; set; }

        public bool bSetBerechtigungenInDic => false;

        public int CreateProjekt(int lStrukFilterID) => 0;

        public string OutAufrufparameter => "";
    }
}
