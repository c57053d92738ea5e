''' <summary>
''' Holds no state; its one method only shows a fixed message box.
''' </summary>
Public Class clsBPNetUserVerw

    Sub TestIt()
        MsgBox("Hallo hier spricht: clsBPUserVerw.TestIt")

    End Sub

End Class
