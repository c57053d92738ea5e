' Builds the ribbon's recent-work pane from a collection of menu items and passes clicks back to
' delegates supplied by the caller. RecentDocumentList clears the pane, adds a heading and a
' separator, then appends one RecentDocumentItem for each menu item, with key tips "P1", "P2" and
' so on in collection order. Each entry shows the menu text and a pin toggle: clicking the entry
' calls the load delegate, while clicking the pin calls the pin delegate and then redraws the pin
' image. An entry counts as pinned when its menu item's Tag begins with "-". The partial class
' also declares several delegate types and a ribbon button field.
Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private Class RecentDocumentList

        Private ReadOnly rightPaneItems As C1.Win.C1Ribbon.RibbonItemCollection
        Private ReadOnly locCollOfMenus As Collection
        Private ReadOnly loadDocument As RibbonButtonLoadBKBNetByRibbonDelegate
        Private ReadOnly pinDocument As RibbonButtonPinUnPinBKBNetByRibbonDelegate
        Private ReadOnly listTopIndex As Integer

        Public Sub New(ByVal rightPaneItems As C1.Win.C1Ribbon.RibbonItemCollection, ByVal parCollOfMnus As Collection,
                       ByVal parLoadDocument As RibbonButtonLoadBKBNetByRibbonDelegate, ByVal parPinDocument As RibbonButtonPinUnPinBKBNetByRibbonDelegate)
            ' The pane is cleared first, so building a new list replaces the previous entries
            ' instead of adding to them.
            rightPaneItems.Clear()

            Me.rightPaneItems = rightPaneItems
            Me.locCollOfMenus = parCollOfMnus
            loadDocument = parLoadDocument
            pinDocument = parPinDocument

            Dim lbl As New C1.Win.C1Ribbon.RibbonListItem(New C1.Win.C1Ribbon.RibbonLabel(Trt("Letzte Arbeiten")))
            lbl.AllowSelection = False
            rightPaneItems.Add(lbl)
            rightPaneItems.Add(New C1.Win.C1Ribbon.RibbonListItem(New C1.Win.C1Ribbon.RibbonSeparator()))
            ' Records the offset of the first document entry: after a clear, the heading and the
            ' separator make it 2. Count subtracts this offset and Item adds it.
            listTopIndex = rightPaneItems.Count

            Dim locIndexCONTAIN = 0
            ' The loop variable is typed, so any element that is not a ToolStripMenuItem makes the
            ' loop throw InvalidCastException.
            For Each locMenu As ToolStripMenuItem In locCollOfMenus

                locIndexCONTAIN = locIndexCONTAIN + 1
                'WICHTIG: Tag gesteuert durch
                '                      Xz.Tag = "1" / "-1" ist für Context Path
                '           sEinträge(locI, 2) = "F" Or "-F" ist für Context Path
                'und gesetzt von SuchPath
                Dim MyKeyTip As String = "P" & locIndexCONTAIN.ToString()

                ' Tag must not be Nothing, or ToString throws. A Tag of "-1" gives a pinned entry
                ' and "1" gives an unpinned one.
                Dim TmpMen As New RecentDocumentItem(locMenu, locMenu.Tag.ToString().StartsWith("-"), loadDocument, pinDocument, MyKeyTip)
                rightPaneItems.Add(TmpMen)
            Next
        End Sub

        Private ReadOnly Property Count As Integer
            Get
                ' For example, five documents give 7 pane items minus the offset of 2, which is 5.
                Return rightPaneItems.Count - listTopIndex
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As RecentDocumentItem
            Get
                ' With an offset of 2, Item(0) reads pane entry 2. A negative index reaches the
                ' heading or separator, and DirectCast then throws.
                Return DirectCast(rightPaneItems(listTopIndex + i), RecentDocumentItem)
            End Get
        End Property

        Public Delegate Sub RibbonButtonLoadBKBNetByRibbonDelegate(ByVal parMnuLASTFIVE As ToolStripMenuItem)

        ''' <param name="parMnuLASTFIVE">Menüpunkt in ‚Letzte 5 geöffnete Programme"</param>
        Public Delegate Sub RibbonButtonPinUnPinBKBNetByRibbonDelegate(ByVal parMnuLASTFIVE As ToolStripMenuItem)

        Public Class RecentDocumentItem
            Inherits C1.Win.C1Ribbon.RibbonListItem

            Private ReadOnly label As C1.Win.C1Ribbon.RibbonButton
            Private WithEvents pin As C1.Win.C1Ribbon.RibbonButton
            Private ReadOnly _myMenu As ToolStripMenuItem
            Private ReadOnly loadDocument As RibbonButtonLoadBKBNetByRibbonDelegate
            Private ReadOnly pinDocument As RibbonButtonPinUnPinBKBNetByRibbonDelegate

            Public Sub New(ByVal parMYMenu As ToolStripMenuItem, ByVal pinned As Boolean,
                           ByVal parLoadDocument As RibbonButtonLoadBKBNetByRibbonDelegate, ByVal parPinDocument As RibbonButtonPinUnPinBKBNetByRibbonDelegate,
                           parKeyTip As String)
                MyBase.New()
                Me._myMenu = parMYMenu
                loadDocument = parLoadDocument
                pinDocument = parPinDocument
                Dim nameOfId As String = _myMenu.Text
                label = New C1.Win.C1Ribbon.RibbonButton(nameOfId)
                label.KeyTip = parKeyTip 'muss eindeutig sein!
                ' The field is typed as RibbonButton but holds a RibbonToggleButton, so the pin
                ' toggles while its Click event is still handled.
                pin = New C1.Win.C1Ribbon.RibbonToggleButton()
                pin.Tag = _myMenu 'damit kann ein Click auf Pin immer wissen wass denn jetzt genau ist
                pin.AllowSelection = True
                SetPinImage()

                Items.Add(label)
                Items.Add(pin)

                ToolTip = Trt("ProjektNr. -> Schätzungsbezeichnung")
            End Sub

            Private Sub Pin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pin.Click
                ' SetPinImage runs after the delegate, so the image shows whatever Tag the
                ' delegate left on the menu item.
                pinDocument.Invoke(DirectCast(pin.Tag, System.Windows.Forms.ToolStripMenuItem))
                SetPinImage()
            End Sub

            Private Sub Me_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
                loadDocument.Invoke(_myMenu)
            End Sub

            Private Sub SetPinImage()
                ' pin.Tag holds the same menu item as _myMenu, so the pin state and the loaded
                ' document always refer to one entry.
                If DirectCast(pin.Tag, ToolStripMenuItem).Tag.ToString().StartsWith("-") Then
                    pin.SmallImage = My.Resources.ribbonPinned
                Else
                    pin.SmallImage = My.Resources.ribbonUnpinned
                End If
            End Sub

        End Class
    End Class

    Private WithEvents RibbonButtonElementeDBDBIMEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton

    Private Delegate Sub AddSiradosBaudatenPositionens(ByVal parData As String)
    Private Delegate Sub AddStammtextPositions()
    Private Delegate Sub DelegateRefreshFlex(ByVal parPRZvonGPSchaetzRichtigstellen As Boolean)
    Private Delegate Sub DelegatefillFlexNeu(ByVal parTreeNodeParent As System.Windows.Forms.TreeNode, ByVal parPositionKoBKBNetDetail As cKoBKBNetDetail, ByVal parDoNotMerkAufgeklappteRows As Boolean)
    Private Delegate Sub MassenChangePosDelegate(ByVal parId As Integer, ByVal parPosNr As String, ByVal parVorwaerts As Boolean, ByVal parRueckwaerts As Boolean)
    Private Delegate Sub MyDelSetNodeText(ByVal params As Object)
    Private Delegate Sub SetFocusDelegate()
    Public Delegate Sub StammtextPositionenAddedEventHandler()
    Private Delegate Sub TakeAVAPositions()
    Private Delegate Sub fill_tvProjekteUndPosInvoke(ByVal parProID As Integer, ByVal parFremdProg As Boolean)
End Class
