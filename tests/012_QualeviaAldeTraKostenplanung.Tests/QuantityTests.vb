Imports Xunit

''' <summary>
''' Quantities: the quantity form (the stand-in of bradaVel's bp_Massen) on a row of the estimate,
''' and quantities that go along when an estimate is copied.
''' </summary>
Public Class QuantityTests

    ''' <summary>
    ''' The ribbon's Massenberechnung opens the quantity form on the current position; the sum of its
    ''' quantity lines that the form saves becomes the position's quantity and, with its unit price,
    ''' its estimated value.
    ''' </summary>
    <Fact>
    Public Sub MassenberechnungTakesTheSavedSumIntoThePosition()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(310, "Q-31", 3100)
        Dim wand As cKoBKBNetDetail = Position(kg, "1", "Mauerwerk", 10, 50D)
        ' The quantity lines of the position in the estimate file: 7.5 and 5 m2.
        For Each linie In {(1, "2,5 * 3"), (2, "(4 - 1,5) * 2")}
            TestSetup.Execute(kg.FullDatabaseName, "INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, RechenText) VALUES (?, ?, ?, ?, ?)", "KSDETAIL", wand.ID, linie.Item1, CStr(linie.Item1), linie.Item2)
        Next

        MitSchaetzung(310, 3100,
            Sub(form, grid)
                grid.Row = GridZeile(grid, wand)
                Klick(form, "RibbonButtonMassenberechnungSchätzungInhalt")

                Dim massen = DirectCast(Feld(form, "clsMassen"), bradaVel.bp_Massen)
                Assert.True(massen.bFrmOpen)
                Assert.Equal({"KSDETAIL", CObj(wand.ID), 3100, 310}, {massen.sKennVon, massen.lIdVon, massen.lLVIdInPro, massen.lProId})
                Assert.Equal("Q-31.BP3KS", massen.sDBDatei)

                ' The user saves the quantities in the form.
                massen.Save(False)
                Assert.Equal("12.500", grid.TextMatrix(grid.Row, grid.ColIndex("MENGE")).Replace(",", "."))
            End Sub)

        Dim saved As New cKoBKBNetDetail With {.ID = wand.ID}
        CType(saved, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = kg.FullDatabaseName
        saved.Laden()
        Assert.True(saved.MengeKZ)
        Assert.Equal(12.5, saved.Menge)
        Assert.Equal(625D, saved.GPSchaetz)
    End Sub

    ''' <summary>
    ''' Clearing the values of a position with quantities in the Dim. column (the quantities are deleted)
    ''' leaves the grid's BeforeEdit handled once.
    ''' </summary>
    <Fact>
    Public Sub ClearingQuantitiesInTheDimColumnKeepsOneBeforeEdit()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(317, "Q-317", 3170)
        Dim wand As cKoBKBNetDetail = PositionMitMassen(kg)
        Dim handlers As Integer
        Dim user As New MainWindowUser
        user.Answer("Yes", "Massenansatz gelöscht")
        user.Run(Sub(form)
                     MainWindowUser.OpenEstimate(form, 317, "DIN06", 3170)
                     Dim grid = MainWindowUser.Grid(form)
                     Assert.True(grid.StartEditing(GridZeile(grid, wand), grid.ColIndex("DIMENSIONONLY")))
                     grid.Editor.Text = "<WERTE LÖSCHEN>"
                     grid.FinishEditing()
                     handlers = CType(GetType(C1.Win.C1FlexGrid.C1FlexGridBase).GetField("BeforeEditEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(grid), [Delegate]).GetInvocationList().Length
                 End Sub)
        Assert.Equal(1, handlers)
    End Sub

    ''' <summary>
    ''' A copy of the estimate (Kopieren of the active estimate) takes the quantity takeoff of a
    ''' position along to the position's copy.
    ''' </summary>
    <Fact>
    Public Sub CopiedEstimateKeepsTheQuantitiesOfItsPositions()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(320, "Q-32", 3200)
        Dim wand As cKoBKBNetDetail = PositionMitMassen(kg)
        TestSetup.Execute(kg.FullDatabaseName, "INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES (?, ?, ?, ?, ?, ?, ?)",
                          "KSDETAIL", wand.ID, 1, "1", 7.5, 1, "2,5 * 3")

        MitSchaetzung(320, 3200,
            Sub(form, grid)
                MitDialog(Of frmNeuSchaetzung)(
                    Sub(dialog)
                        TestSetup.Find(Of Windows.Forms.TextBox)(dialog, "txtWaehrung").Text = "EUR"
                        TestSetup.Find(Of Windows.Forms.Button)(dialog, "btnOk").PerformClick()
                    End Sub,
                    Sub() Klick(form, "mnuKopiereAktSchaetzung"))
            End Sub)

        Dim kopie = Lies(kg.FullDatabaseName, "SELECT ID FROM BKBNetDetail WHERE KoID <> 3200 AND Bezeichnung = 'Mauerwerk'")
        Assert.Single(kopie)
        Dim zeilen = Lies(kg.FullDatabaseName, "SELECT RechenText, ZlSum FROM TabMassen WHERE KennVon = 'KSDETAIL' AND IdVon = " & CInt(kopie(0)("ID")))
        Assert.Equal("2,5 * 3", CStr(Assert.Single(zeilen)("RECHENTEXT")))
        Assert.Equal(7.5, CDbl(zeilen(0)("ZLSUM")))
    End Sub

    ''' <summary>A position 1 "Mauerwerk" (7,5 at 50) under the cost group, its quantity taken from a takeoff of 7,5.</summary>
    Private Function PositionMitMassen(kg As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim wand As cKoBKBNetDetail = Position(kg, "1", "Mauerwerk", 7.5, 50D)
        wand.MengeKZ = True
        wand.Speichern()
        TestSetup.Execute(kg.FullDatabaseName, "INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES (?, ?, ?, ?)", "KSDETAIL", wand.ID, "3", 7.5)
        Return wand
    End Function
End Class
