' Notifies another component of cost-group table changes: each sub creates the COM object
' bp_Runtime.bp_Post late-bound (hence Option Strict Off), sends one message from bpkogrpcrea to
' kostenplanung tagged kgdeleted or kgnew, then releases the object.
Option Strict Off
Option Explicit On

Module modBPKoGrpCreaPost

    'Wenn Kostengruppe gelöscht ist aus der Tabelle
    Public Sub PostViaRuntime_KGDeleted()

        Dim bpPost As Object

        bpPost = CreateObject("bp_Runtime.bp_Post")

        If Not bpPost Is Nothing Then
            bpPost.PostSend(0, "bpkogrpcrea", , 0, "kostenplanung", , 0, , , , , "kgdeleted")
            ' Drops the COM reference now instead of leaving it to garbage collection.
            If Runtime.InteropServices.Marshal.IsComObject(bpPost) Then Runtime.InteropServices.Marshal.ReleaseComObject(bpPost)
            bpPost = Nothing
        End If

    End Sub

    'Wenn Kostengruppe neu angelegt ist in der Tabelle
    Public Sub PostViaRuntime_KGNew()

        Dim bpPost As Object

        bpPost = CreateObject("bp_Runtime.bp_Post")

        If Not bpPost Is Nothing Then
            ' Same call as the delete notice; only the final keyword differs.
            bpPost.PostSend(0, "bpkogrpcrea", , 0, "kostenplanung", , 0, , , , , "kgnew")
            If Runtime.InteropServices.Marshal.IsComObject(bpPost) Then Runtime.InteropServices.Marshal.ReleaseComObject(bpPost)
            bpPost = Nothing
        End If

    End Sub

End Module
