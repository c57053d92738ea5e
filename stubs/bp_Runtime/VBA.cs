// Stand-in for the two message box enumerations of the VBA type library that the bp_Runtime
// interop (055) names; the type library's interop is not to be had. The values are those of
// Visual Basic's MsgBoxStyle and MsgBoxResult, so the stand-ins hand them on by a cast.
namespace VBA
{
    public enum VbMsgBoxStyle
    {
        vbOKOnly = 0,
        vbOKCancel = 1,
        vbAbortRetryIgnore = 2,
        vbYesNoCancel = 3,
        vbYesNo = 4,
        vbRetryCancel = 5,
        vbCritical = 16,
        vbQuestion = 32,
        vbExclamation = 48,
        vbInformation = 64,
    }

    public enum VbMsgBoxResult
    {
        vbOK = 1,
        vbCancel = 2,
        vbAbort = 3,
        vbRetry = 4,
        vbIgnore = 5,
        vbYes = 6,
        vbNo = 7,
    }
}
