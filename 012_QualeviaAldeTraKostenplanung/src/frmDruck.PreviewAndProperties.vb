' Handles the print form's preview button and exposes the heading and currency text as properties.
' A preview click raises the shared preview flag, then calls setPrivateVars and druckeListe in
' that order. The properties only read and write their backing fields.
Imports System.Runtime.InteropServices
Imports BPCoreLib

Partial Public Class frmDruck
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    Private Sub btnVorschau_Click(
            ByVal sender As System.Object,
            ByVal e As System.EventArgs) _
            Handles btnVorschau.Click
        ' The flag is set before both calls, so it is already true when they run; nothing here
        ' resets it.
        privateMitVorschau = True
        setPrivateVars()
        druckeListe()
    End Sub
    '------------------------------------------------------------------------------------------------------------------------
    Public Property Ueberschrift() As String
        Get
            ' Returns the stored value unchanged, so it stays Nothing until first set.
            Ueberschrift = mvarUeberschrift
        End Get
        Set(ByVal Value As String)
            mvarUeberschrift = Value
        End Set
    End Property
    '------------------------------------------------------------------------------------------------------------------------
    Public Property Waehrung() As String
        Get
            Waehrung = mvarWaehrung
        End Get
        Set(ByVal Value As String)
            ' Stored as given, with no check or trimming.
            mvarWaehrung = Value
        End Set
    End Property
    '------------------------------------------------------------------------------------------------------------------------
End Class
