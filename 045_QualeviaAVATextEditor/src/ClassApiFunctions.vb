''' <summary>
''' Wraps the user32 SetWindowLong call and provides SuspendPaint and ResumePaint, which switch a
''' control's redrawing off and on with WM_SETREDRAW. Every SuspendPaint needs a later ResumePaint,
''' or the control stays frozen on screen.
''' </summary>
Friend Class ClassApiFunctions
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Public Shared Function SetWindowLong(ByVal hWnd As IntPtr, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.I4)> ByVal nIndex As WindowLongFlags, ByVal dwNewLong As IntPtr) As Integer

    End Function

    Enum WindowLongFlags As Integer
        GWL_EXSTYLE = (-20)
        GWLP_HINSTANCE = (-6)
        GWLP_HWNDPARENT = (-8)
        GWL_ID = (-12)
        GWL_STYLE = (-16)
        GWL_USERDATA = (-21)
        GWL_WNDPROC = (-4)
        DWLP_USER = 8 '&H8
        DWLP_MSGRESULT = 0 '&H0
        DWLP_DLGPROC = 4
    End Enum

    ''' <summary>
    ''' Arbeit Beginnen, Bildschirm einfrieren
    ''' </summary>
    Public Shared Sub SuspendPaint(ctrl As Windows.Forms.Control)
        ' WM_SETREDRAW is message 11, and a wParam of zero turns redrawing off.
        Dim WM_SETREDRAW As Integer = 11
        Dim m As Windows.Forms.Message = Windows.Forms.Message.Create(ctrl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
        Windows.Forms.NativeWindow.FromHandle(ctrl.Handle).DefWndProc(m)
    End Sub

    ''' <summary>
    ''' Arbeit beendet, Bildschirm aktualisieren
    ''' </summary>
    Public Shared Sub ResumePaint(ctrl As Windows.Forms.Control)
        Dim WM_SETREDRAW As Integer = 11
        ' A wParam of 1 turns redrawing back on.
        Dim wparam As New IntPtr(1)
        Dim m As Windows.Forms.Message = Windows.Forms.Message.Create(ctrl.Handle, WM_SETREDRAW, wparam, IntPtr.Zero)
        Windows.Forms.NativeWindow.FromHandle(ctrl.Handle).DefWndProc(m)
        ' Turning redraw back on does not repaint anything by itself, so Invalidate makes the
        ' changes made while suspended visible.
        ctrl.Invalidate()
    End Sub

End Class
