'DBD Wahl wird als eigener Worker ausgegliedert, sonst ist das GrabScreen Logo für
'immer dabei NUR debug
Public Class cDBDWahlWorker
    Dim _DBDXML As bp_dXML.clsDBDxml

    Dim _DBDFinishCallbackDelegate As DBDFinishCallback
    Dim _Enabler As EnableCallback
    Public Sub New(ByVal ADBDXML As bp_dXML.clsDBDxml, ByVal ADBDFinishCallbackDelegate As DBDFinishCallback, ByVal AEnabler As EnableCallback)
        Me._DBDXML = ADBDXML
        Me._DBDFinishCallbackDelegate = ADBDFinishCallbackDelegate
        Me._Enabler = AEnabler
    End Sub

    ''' <summary>
    ''' Runs DBD_Wahl_V2 and forces the result to False when the object reports Online. The finish
    ''' callback fires only on a True result, while the enabler fires whenever the object is still
    ''' set, whether or not the call succeeded.
    ''' </summary>
    Public Sub ThreadProc()
        Dim Ok As Boolean = False

        If Not IsNothing(_DBDXML) Then
            Ok = _DBDXML.DBD_Wahl_V2
            ' Re-reading the field here means that a RequestStop arriving during the call skips
            ' both callbacks.
            Dim CurrentXML As bp_dXML.clsDBDxml = _DBDXML
            If Not IsNothing(CurrentXML) Then
                If CurrentXML.Online = True Then Ok = False
                If Ok And Not IsNothing(_DBDFinishCallbackDelegate) Then
                    _DBDFinishCallbackDelegate.Invoke(Ok)
                End If

                If Not IsNothing(_Enabler) Then
                    _Enabler.Invoke()
                End If
            End If
        End If
    End Sub

    Public Sub RequestStop()
        _DBDXML = Nothing
    End Sub

End Class
