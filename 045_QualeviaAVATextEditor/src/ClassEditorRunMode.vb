''' <summary>
''' Wraps the current ClassDocumentInfo and answers run-mode questions from it. It reports whether
''' the document is a letter (AppName "TEXTE"), an AVA position (PosTextArt 1 to 3) or text-field
''' only, and whether data fields and Bieterfeld are allowed. It also builds the template path and
''' stream type. DocumentInfo must be set before calling any method except GetVorlageType, since the
''' rest read it.
''' </summary>
Class ClassEditorRunMode
    Private _CurrentDocumentInfo As ClassDocumentInfo
    Property DocumentInfo As ClassDocumentInfo
        Get
            Return _CurrentDocumentInfo
        End Get
        Set(value As ClassDocumentInfo)
            _CurrentDocumentInfo = value
        End Set
    End Property

    Public Function IsTextfeldOnly() As Boolean
        If _CurrentDocumentInfo.NurEditBobbel = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsBrief() As Boolean
        Return _CurrentDocumentInfo.AppName = "TEXTE"
    End Function

    Public Function IsAvaPosition() As Boolean
        Return _CurrentDocumentInfo.PosTextArt = 1 Or _CurrentDocumentInfo.PosTextArt = 2 Or _CurrentDocumentInfo.PosTextArt = 3
    End Function

    Public Function IsDatafieldAllowed() As Boolean
        'Wenn nicht gesperrt sind, dürfen wir den Button bzw. das Fenster mit den Feldern anzeigen.
        Return _CurrentDocumentInfo.NotDisableDataFieldSettings
    End Function

    Public Function IsBieterFeldAllowed() As Boolean
        Return _CurrentDocumentInfo.EinfuegenBieterfeldEnabled
    End Function


    Public Function GetVorlageName() As String
        Dim prefix = "Vorlage_"
        Dim postfix = ".docx"
        Dim vorlageArt = "Brief"
        Dim pfad As String = Qualevia.Allgemein.Base.ModBpIniNET.WinPfad("Texte", False)

        If IsDatafieldAllowed() = False Then
            ' Example: PosTextArt 2 with data fields disabled gives pfad & "Vorlage_AVA2.docx",
            ' otherwise "Vorlage_Brief.docx". Pfad is joined with no separator added.
            vorlageArt = "AVA" & _CurrentDocumentInfo.PosTextArt
        End If
        Return pfad & prefix & vorlageArt & postfix
    End Function

    ''' <summary>
    ''' WordprocessingML (DOCX) matches the ".docx" template that GetVorlageName builds.
    ''' </summary>
    Public Function GetVorlageType() As TXTextControl.StreamType
        Return TXTextControl.StreamType.WordprocessingML

    End Function
End Class
