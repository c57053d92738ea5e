// Stand-in for the restricted file dialog of the outside component bp_Browse4Folder (a VB6
// folder dialog that is not to be had). The suite only creates it and calls none of its members,
// so it holds none.
namespace bp_Browse4Folder
{
    using System.Runtime.InteropServices;

    [ProgId("bp_Browse4Folder.restrictedFileDialog"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class restrictedFileDialog
    {
    }
}
