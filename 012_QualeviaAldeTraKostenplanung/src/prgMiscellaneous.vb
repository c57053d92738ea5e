''' <summary>
''' Covers two grid-drawing helpers. clsBorderProperties copies a FlexGrid cell border's color,
''' direction and style into a standalone object; both constructors start from transparent,
''' horizontal and no style, and the second one overwrites these from a non-null border.
''' clsColorBitmap turns a color or an "r;g;b" string into a 16×16 swatch bitmap with a centred
''' filled square. It can keep that bitmap in a shared cache keyed by the string, so repeated
''' requests return the same instance.
''' </summary>
Public Class clsBorderProperties
    Private mvarColor As System.Drawing.Color
    Private mvarBorderDir As C1.Win.C1FlexGrid.BorderDirEnum
    Private mvarBorderStyle As C1.Win.C1FlexGrid.BorderStyleEnum

    Public Property Color() As System.Drawing.Color
        Get
            Return mvarColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarColor = Value
        End Set
    End Property

    Public Property BorderDir() As C1.Win.C1FlexGrid.BorderDirEnum
        Get
            Return mvarBorderDir
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.BorderDirEnum)
            mvarBorderDir = Value
        End Set
    End Property

    Public Property BorderStyle() As C1.Win.C1FlexGrid.BorderStyleEnum
        Get
            Return mvarBorderStyle
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.BorderStyleEnum)
            mvarBorderStyle = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        Me.mvarColor = System.Drawing.Color.Transparent
        Me.mvarBorderDir = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
        Me.mvarBorderStyle = C1.Win.C1FlexGrid.BorderStyleEnum.None
    End Sub

    Public Sub New(ByVal parBorder As C1.Win.C1FlexGrid.CellBorder)
        MyBase.New()

        Me.mvarColor = System.Drawing.Color.Transparent
        Me.mvarBorderDir = C1.Win.C1FlexGrid.BorderDirEnum.Horizontal
        Me.mvarBorderStyle = C1.Win.C1FlexGrid.BorderStyleEnum.None

        ' A null border leaves the default values in place.
        If Not parBorder Is Nothing Then
            Me.mvarColor = parBorder.Color
            Me.mvarBorderDir = parBorder.Direction
            Me.mvarBorderStyle = parBorder.Style
        End If
    End Sub
End Class

Public Class clsColorBitmap
    ''' <summary>
    ''' The cache is shared across all callers; a cached bitmap is handed out as the same object
    ''' each time.
    ''' </summary>
    Private Shared myColors As New Generic.Dictionary(Of String, Drawing.Bitmap)

    ''' <summary>
    ''' Liefere Bitmap zu Farbstring
    ''' </summary>
    Public Shared Function GetBitmap(ByVal parColorString As String, ByVal parPufferBitmap As Boolean) As Drawing.Bitmap

        Dim myRetBMP As Drawing.Bitmap = Nothing

        ' A cache hit returns the stored bitmap even when parPufferBitmap is False.
        If myColors.ContainsKey(parColorString) Then
            myRetBMP = myColors.Item(parColorString)
        Else
            Dim myBitmap As Drawing.Bitmap
            myBitmap = CreateColorFilledBitmap(getColorByFarbStr(parColorString))
            If Not myBitmap Is Nothing Then
                ' Without buffering, each call builds a fresh bitmap.
                If parPufferBitmap Then myColors.Add(parColorString, myBitmap)

                myRetBMP = myBitmap
            End If
        End If

        Return myRetBMP
    End Function

    ''' <summary>
    ''' Liefere Bitmap zu Farbe
    ''' </summary>
    ''' <param name="parPufferBitmap">speichere Bitmap in Hashtable</param>
    Public Shared Function GetBitmap(ByVal parColor As System.Drawing.Color, ByVal parPufferBitmap As Boolean) As Drawing.Bitmap
        ' Alpha is dropped: only R, G and B go into the key, so (255,128,0) becomes "255;128;0".
        Return GetBitmap(createFarbStrByColor(parColor), parPufferBitmap)
    End Function

    Private Shared Function getColorByFarbStr(ByVal parFarbStr As String) As System.Drawing.Color
        getColorByFarbStr = System.Drawing.Color.Empty

        Try
            ' The string must hold at least three ';'-separated integers; missing or non-numeric
            ' parts land in the Catch and return Color.Empty.
            Dim myValues() As String = parFarbStr.Split(";"c)
            Dim r As Integer = Integer.Parse(myValues(0))
            Dim g As Integer = Integer.Parse(myValues(1))
            Dim b As Integer = Integer.Parse(myValues(2))
            getColorByFarbStr = System.Drawing.Color.FromArgb(r, g, b)
        Catch ex As System.Exception
            'Mache nix
        End Try

        Return getColorByFarbStr
    End Function

    Private Shared Function createFarbStrByColor(ByVal parColor As System.Drawing.Color) As String
        Dim myColorString As String = ""

        Try
            Dim r As Integer = parColor.R
            Dim g As Integer = parColor.G
            Dim b As Integer = parColor.B
            ' Produces the same "r;g;b" format that getColorByFarbStr parses.
            myColorString = r.ToString & ";"c &
                            g.ToString & ";"c &
                            b.ToString
        Catch ex As System.Exception
            'Mache nix
        End Try

        Return myColorString
    End Function

    Private Shared Function CreateColorFilledBitmap(ByVal parColor As System.Drawing.Color) As Drawing.Bitmap
        ' create a new bitmap 16 x 16 pixels
        Dim sourceBmp As New Drawing.Bitmap(16, 16)

        'Painting is in "total color"(not with dithering) !!
        'leave margin of 3 pixel on each side
        For y As Integer = 3 To 12
            ' Indices 3 to 12 inclusive fill a 10×10 square, leaving pixels 0–2 and 13–15
            ' untouched on each side.
            For x As Integer = 3 To 12
                sourceBmp.SetPixel(x, y, parColor)
            Next
        Next

        Return sourceBmp
    End Function
End Class
