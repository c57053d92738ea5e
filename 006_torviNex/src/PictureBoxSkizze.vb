' Shows a sketch file in a PictureBox whenever SkizzenDatei is set. The setter disposes the
' previous image before LoadSkizze runs. LoadSkizze resolves a bare file name against the
' ELESKIZZEN path, renders WMF metafiles into a zoomed bitmap, and loads BMP, PNG and JPG
' directly. Any other extension, and any error, leaves the box empty.
Imports System.Drawing.Imaging
Public Class PictureBoxSkizze
    Inherits PictureBox

    Private _skizzenDatei As String
    Public Property SkizzenDatei() As String
        Get
            Return _skizzenDatei
        End Get
        Set(ByVal Value As String)
            _skizzenDatei = Value
            Dim altesBild As Image = Me.Image
            Me.Image = Nothing
            If altesBild IsNot Nothing Then altesBild.Dispose()
            ' In VB string comparison Nothing counts as empty, so both Nothing and "" clear the
            ' image.
            If _skizzenDatei > "" Then
                Me.LoadSkizze(_skizzenDatei)
            Else
                Me.Image = Nothing
            End If
        End Set
    End Property

    Private Sub LoadSkizze(ByVal Filename As String)
        Try
            Dim Pfad As String
            ' InStr returns 0 when there is no backslash, so only bare names get the sketch folder
            ' prefixed.
            If InStr(Filename, "\") <= 0 Then
                Pfad = WinPfad("ELESKIZZEN", False)
                Filename = Pfad & Filename
            End If

            Select Case System.IO.Path.GetExtension(Filename).ToLower

                Case ".wmf"
                    'Liest eine Metafile in eine Bitmap ein, mit der die PictureBox gefüllt wird
                    Dim images As New Imaging.Metafile(IO.File.OpenRead(Filename))

                    ' Quellgröße bestimmen
                    'Zieldatei vorbereiten
                    Dim bmp As Bitmap = New Bitmap(images.Width, images.Height)
                    ' The metafile is drawn at its own size, and Zoom mode then scales the bitmap
                    ' to fit the box.
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    'Metafile einlesen und in Zieldatei überführen
                    g.DrawImage(images, 0, 0, images.Width, images.Height)
                    Me.SizeMode = PictureBoxSizeMode.Zoom
                    Me.Image = bmp
                    g.Dispose()
                    images.Dispose()

                Case ".bmp", ".png", ".jpg"
                    Me.Image = Bitmap.FromStream(IO.File.OpenRead(Filename))

                Case Else
                    Me.Image = Nothing

            End Select

        Catch
            Me.Image = Nothing
        End Try

    End Sub

End Class
