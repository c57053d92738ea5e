' Reads and rewrites text for imported entries: it picks a running number between two existing
' ones, finds the next selection number stored after a given one, copies a sketch file into its
' target path, and turns dot runs and "free/own details" placeholders in RTF text into input
' fields. The members share no state except the KEY_BOBBEL constant, so they can be called in any
' order. ReplaceDots works in two passes: first every placeholder becomes the marker "!<<Bobbel>>
' ", then a regex turns each marker into an RTF field.
Imports System.Data.Common
Imports BEAVADB
Imports System.Text.RegularExpressions
Imports Qualevia.Allgemein.DB.BPDBEngine
Imports Qualevia.Allgemein.Main
Imports BEAVADB.TYPES
Imports BEAVADB.NET
Imports BEAVAWP.NET
Imports Qualevia.Allgemein
Public Class ClassWorkingFunctions

  Public Const KEY_BOBBEL As Byte = 157

  ''' <summary>
  ''' With no following number (dLfdNach = 0), the result is the next whole number above dLfdVor,
  ''' e.g. 3.5 gives 4 and 3 gives 4. Otherwise the step shrinks with the gap: Vor 2 and Nach 3 give
  ''' 2.01, Vor 2 and Nach 2.01 give 2.0001. A gap of zero or less leaves dInc at 0. That case, or a
  ''' step that would reach dLfdNach, takes the warning branch and returns dLfdVor + 0.00000001.
  ''' </summary>
  Public Function dGetNeueLfdNrZwischen(ByVal dLfdVor As Double, ByVal dLfdNach As Double, ByVal bMitMsg As Boolean) As Double
    If dLfdNach = 0 Then
      dGetNeueLfdNrZwischen = dLfdVor + 1
      If Int(dLfdVor) + 1 > dLfdVor Then
        dGetNeueLfdNrZwischen = Int(dLfdVor) + 1
      End If
    Else
      Dim dDiff, dInc As Double
      dDiff = dLfdNach - dLfdVor
      If dDiff <= 0 Then
      Else
        If dDiff > 0.019 Then
          dInc = 0.01
        ElseIf dDiff > 0.0019 Then
          dInc = 0.0001
        ElseIf dDiff > 0.000019 Then
          dInc = 0.000001
        Else
          dInc = dDiff / 2
        End If
      End If
      If dInc = 0 Or dInc = dDiff Or dLfdVor + dInc = dLfdNach Then
        If bMitMsg Or IsDesignNET() Then
          MsgBox(Trt("Zu viele Einfügungen!") + vbNewLine + Trt("Neunummerierung (Dienste) erforderlich!"), vbInformation, "AVA")
        End If
        dGetNeueLfdNrZwischen = dLfdVor + 0.00000001

      Else
        dGetNeueLfdNrZwischen = dLfdVor + dInc
      End If

    End If

  End Function

  Public Function NextSelNr(ByVal dVonSelNr As Double, ByVal sPfadDatei As String) As Double

    Dim ResColl As Collection
    ' The filter is built with the invariant culture so the number always has a dot as its decimal
    ' separator, whatever the user's locale. Only the first item returned is used; with no hit the
    ' result is dVonSelNr + 1.
    ResColl = GetObjectResultColl(sPfadDatei, GetType(cBaseTEXTE), "SELNR > " & dVonSelNr.ToString(System.Globalization.CultureInfo.InvariantCulture), "SelNr", Nothing, Nothing)
    If ResColl.Count > 0 Then
      For Each oTxt As cBaseTEXTE In ResColl
        NextSelNr = oTxt.SelNr
        Exit For
      Next
    Else
      NextSelNr = dVonSelNr + 1
    End If

  End Function

  Public Function SkizzenCopy(ByVal VonSkizzenPfad As String, ByVal BildDateiPfadname As String) As Boolean
    ' Blank paths copy nothing. Otherwise the file with the target's bare file name is taken from
    ' the VonSkizzenPfad folder, and lStat is not checked afterwards.
    If VonSkizzenPfad.Trim = "" Or BildDateiPfadname.Trim = "" Then

    Else
      Dim sOrg = OhnePfad(BildDateiPfadname, False)
      Dim lStat As Integer
      UFileCopyNET(VonSkizzenPfad & "\" & sOrg, BildDateiPfadname, lStat, False, False, True, False, False)
    End If
  End Function

  Public Function ReplaceDots(ByRef sx As String, Optional ByVal sSuch2 As String = "[FREIE ANGABEN]") As Boolean
    Const sSuch1_1 = "(FREIE ANGABEN)"
    Const sSuch1_2 = "(EIGENE ANGABEN)"

    Const sSuch2_1 = "(EIGENE ANGABEN"
    Const sSuch2_2 = " (\plain\f0\fs20\b EIGENE ANGABEN)"
    Const sSuchN_2 = "\plain\f0\fs20\b  (EIGENE ANGABEN)"  '(=> Mit Vorbelegg!)
    Dim a, i As Integer
    ' Outside the designer, errors in the replacements are passed over, so the text may end up
    ' only partly converted.
    If IsDesignNET() = False Then On Error Resume Next
    Ersetz(sx, sSuch2_2, sSuchN_2, vbTextCompare)

    ' Each run of two or more dots becomes the marker. For "ab...c" the run starts at 3, i stops
    ' at 6 on "c", and the result is "ab!<<Bobbel>> c". A run at the very end leaves i past the
    ' end, and nothing follows the marker.
    Do
      a = InStr(sx, "..")
      If a > 0 Then
        For i = a To Len(sx)
          If Mid(sx, i, 1) <> "." Then
            Exit For
          End If
        Next
        sx = Left(sx, a - 1) & "!<<Bobbel>> " & Mid(sx, i)
      Else
        Exit Do
      End If
    Loop

    ' Placeholders are converted only when sSuch2 is not blank; otherwise the dot markers stay in
    ' the text as they are.
    If Trim(sSuch2) <> "" Then
      Ersetz(sx, sSuch2, KEY_BOBBEL)
      Ersetz(sx, sSuch1_1, KEY_BOBBEL)
      Ersetz(sx, sSuch1_2, KEY_BOBBEL)
      Ersetz(sx, sSuch2_1, KEY_BOBBEL)
      ' These checks act only on a placeholder cut off at the end of the text, or on its remainder
      ' at the start.
      If Right(sx, 7) = "[FREIE " Then
        Ersetz(sx, "[FREIE ", KEY_BOBBEL)
      End If
      If Right(sx, 7) = "(FREIE " Then
        Ersetz(sx, "(FREIE ", KEY_BOBBEL)
      End If
      If Right(sx, 8) = "(EIGENE " Then
        Ersetz(sx, "(EIGENE ", KEY_BOBBEL)
      End If

      If Left(sx, 8) = "ANGABEN]" Then
        Ersetz(sx, "ANGABEN]", "")
      End If
      If Left(sx, 8) = "ANGABEN)" Then
        Ersetz(sx, "ANGABEN)", "")
      End If

      If Left(sx, 7) = "ANGABEN" Then
        Ersetz(sx, "ANGABEN", "")
      End If

      Dim p1, p2 As String
      Dim zl As Integer = 0
      ' Group 1 takes the nearest preceding font and size sequence (\f<n>\fs<n>) and the text
      ' after it that holds no further size sequence. Group 2 repeats the font and size after each
      ' \plain, so the text after the field keeps its formatting.
      p1 = "((\\f\d+\\fs\d+)((?!\\fs\d+).)*)(!<<Bobbel>>)"
      p2 = "$1{\*\txfieldstart\txfieldtype0\txfieldflags128\txfielddata 000007d1}\plain$2\cb3\chshdng0\chcfpat0\chcbpat3 []{\*\txfieldend}\plain$2"
      Do While InStr(sx, "!<<Bobbel>>") > 0
        sx = System.Text.RegularExpressions.Regex.Replace(sx, p1, p2)
        zl = zl + 1
        ' A marker with no font and size sequence before it never matches. The cap of 80 passes
        ' ends the loop in that case and leaves the marker in place.
        If zl >= 80 Then
          Exit Function
        End If
      Loop

    End If
  End Function


End Class
