''' <summary>
''' Keeps a shared, lazily built dictionary of four position types keyed by their codes "NNN",
''' "NEN", "GNN" and "ANN". Each entry has a label translated with Trt and an OhneGP flag.
''' NewFillListe empties and drops the cache, so the next Liste access builds it again and
''' translates the labels anew.
''' </summary>
Public Class clsKoPosTypen

    Private Shared _Liste As Dictionary(Of String, clsPosTyp) = Nothing
    Public Shared ReadOnly Property Liste As Dictionary(Of String, clsPosTyp)
        Get
            ' Builds the dictionary only on the first access; later reads return the same
            ' instance.
            If _Liste Is Nothing Then
                _Liste = New Dictionary(Of String, clsPosTyp)
                Dim wrkListItem As clsPosTyp = Nothing

                wrkListItem = New clsPosTyp
                With wrkListItem
                    .PosTyp = "NNN"
                    ' The label is translated once, at build time, so it follows the language that
                    ' is active at that moment.
                    .Bezeichnung = Trt("Normalbereich")
                    .OhneGP = False
                    .DruckBez = ""  'entfällt!!!
                End With
                ' Dictionary.Add throws on a duplicate key, so the codes of the entries must stay
                ' distinct.
                _Liste.Add(wrkListItem.PosTyp, wrkListItem)

                wrkListItem = New clsPosTyp
                With wrkListItem
                    .PosTyp = "NEN"
                    .Bezeichnung = Trt("Bedarfsbereich")
                    ' Of the four types, only NEN and ANN set OhneGP to True.
                    .OhneGP = True
                    .DruckBez = ""  'entfällt!!!
                End With
                _Liste.Add(wrkListItem.PosTyp, wrkListItem)

                wrkListItem = New clsPosTyp
                With wrkListItem
                    .PosTyp = "GNN"
                    .Bezeichnung = Trt("Grundbereich")
                    .OhneGP = False
                    .DruckBez = ""  'entfällt!!!
                End With
                _Liste.Add(wrkListItem.PosTyp, wrkListItem)

                wrkListItem = New clsPosTyp
                With wrkListItem
                    .PosTyp = "ANN"
                    .Bezeichnung = Trt("Alternativbereich")
                    .OhneGP = True
                    .DruckBez = ""  'entfällt!!!
                End With
                _Liste.Add(wrkListItem.PosTyp, wrkListItem)


            End If
            Return _Liste
        End Get
    End Property

    ''' <summary>
    ''' Requires that Liste has been read at least once; otherwise _Liste is Nothing and Clear
    ''' fails. Callers that still hold the old dictionary see it empty after this call.
    ''' </summary>
    Shared Sub NewFillListe()
        _Liste.Clear()
        _Liste = Nothing
    End Sub

End Class
