' A grid control builds its columns from a named configuration stored in a database file, and
' restores saved layouts (profiles) from the same file. Loading a schema reads the configuration,
' picks a profile, and applies the configuration before the profile. The profile is chosen in
' order: the user's recorded choice, then the user's custom profile, then the shared default.
' Column drags, resizes and freezes rebuild the current profile from the grid. That profile is
' then either saved to the database or, when it came from code, reported through
' SolteVikProfileModified. Failures are reported as SolteVikCriticalERROR codes, and the failing
' method simply returns.
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Xml.Serialization
Imports System.Text
Imports System.Math
Imports System.Windows.Forms


<LicenseProviderAttribute(GetType(LicenseProvider))>
Public Class SolteVik
    Inherits C1FlexGrid

    ''' <summary>
    ''' Raised when SavePROFILE has turned the default into the user's custom profile, and after a
    ''' delete. It carries the display names as SolteVikGetAvailableProfileNames builds them.
    ''' </summary>
    Public Event SolteVikListOfAvailableProfilesChanged(ByVal availableProfiles() As String)
    ''' <summary>
    ''' Raised by UpdateCurrentProfile instead of saving when bIsDbProfile is False, with the
    ''' profile just rebuilt from the grid.
    ''' </summary>
    Public Event SolteVikProfileModified(ByVal newProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE)
    ''' <summary>
    ''' The single error channel: methods that raise it exit without throwing, so hosts must handle
    ''' it to learn why a load did nothing.
    ''' </summary>
    Public Event SolteVikCriticalERROR(ByVal Exception As SolteVikExceptionEnum)

    ''' <summary>
    ''' Maps each German source text to its value from Trt. Filled once by
    ''' BuildTranslationDictionary, so a lookup of a key not added there throws
    ''' KeyNotFoundException.
    ''' </summary>
    Friend TrtDict As Dictionary(Of String, String)

    ''' <summary>
    ''' The profile last applied or rebuilt. It is Nothing until a schema loads, which is why
    ''' UpdateCurrentProfile checks bSchemaActive before reading its Name.
    ''' </summary>
    Friend currentProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE
    ''' <summary>
    ''' Configuration columns keyed by column name. ApplyPROFILE uses it to skip profile columns the
    ''' configuration lacks, and to read Locked and UserVisible.
    ''' </summary>
    Friend CONFIGcols As New Dictionary(Of String, clsSolteVikSerializationClasses.clsFLEXCONFIGcolumn)
    ''' <summary>
    ''' Grid columns whose configuration marks them Locked; the two lock colour setters repaint
    ''' exactly these.
    ''' </summary>
    Friend LockedCols As New List(Of Column)
    ''' <summary>
    ''' Set by SavePROFILE when it renames the default profile to the user's custom one. It is
    ''' cleared again on both the success and the failure path of the same call.
    ''' </summary>
    Friend ProfileSwitched As Boolean = False

    Friend bSchemaActive As Boolean = False       'indicates if an flexschema was yet loaded or not - when not -> avoid database calls by the user
    Friend bIsDbProfile As Boolean = False        'indicates if the currently selected profile is dynamic (=database profile) or local only (profiles, which were set entirely through code)


    ''' <summary>
    ''' Values are fixed explicitly, so hosts may compare or store the numbers.
    ''' </summary>
    Public Enum SolteVikExceptionEnum
        FLEXnameNotSet = 0
        DataBaseNotSet = 1
        DataBaseNotFound = 2
        GridConfigurationNotFound = 3
        ConfigurationXmlIsEmpty = 4
        NoFlexSchemaLoaded = 5
        DefaultProfileNotFound = 6
        ProfileXmlIsEmpty = 7
        UserProfileNotFound = 8
        ProfileNotFound = 9
        ConfigurationXmlDeserializationERROR = 10
        ProfileXmlDeserializationERROR = 11
        ProfileNotCompatibleWithActiveFlexSchema = 12
        ProfileXmlSerializationERROR = 13
        ErrorWhileSavingProfileToDB = 14
    End Enum

#Region "Properties"

    ''' <summary>
    ''' Path of the database file holding configurations, profiles and user choices; every database
    ''' helper here is pointed at it.
    ''' </summary>
    Public Property SolteVikconfigDB() As String


    ''' <summary>
    ''' Taken from the configuration's Name by LoadCONFIG and ApplyCONFIG. It is used as FLEXNAME
    ''' for every profile read, write and delete.
    ''' </summary>
    Public ReadOnly Property SolteVikname() As String


    ''' <summary>
    ''' Nothing after SolteVikLoadSCHEMA with objects; "SINGLEUSER" when the database overload gets
    ''' an empty user name.
    ''' </summary>
    Public ReadOnly Property SolteVikuserName() As String

    ''' <summary>
    ''' Reverses the reserved stored names into translated display names; for example
    ''' "[SINGLEUSER§CUSTOM]" comes back as the translation of "Benutzerdefiniert".
    ''' </summary>
    Public ReadOnly Property SolteVikprofileName() As String
        Get
            If currentProfile IsNot Nothing Then
                If currentProfile.Name = "$DEFAULT" Then
                    Return TrtDict("Standardprofil")
                ElseIf currentProfile.Name.EndsWith("§CUSTOM]") Then
                    Return TrtDict("Benutzerdefiniert")
                Else
                    Return currentProfile.Name
                End If
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' When False, SavePROFILE returns at once, so layout changes on a database profile are neither
    ''' stored nor raised as an event.
    ''' </summary>
    Public Property SolteViksaveProfileChanges() As Boolean = True

    ''' <summary>
    ''' Setting this recolours every locked column immediately. ApplyPROFILE writes the backing
    ''' field instead and colours locked columns in its own loop.
    ''' </summary>
    Friend Property SolteViklockedColumnForeColor() As System.Drawing.Color
        Get
            Return m_SolteViklockedColumnForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Dim c As Column
            For Each c In LockedCols
                c.Style.ForeColor = value
            Next
            m_SolteViklockedColumnForeColor = value
        End Set
    End Property
    Private m_SolteViklockedColumnForeColor As System.Drawing.Color

    ''' <summary>
    ''' Same pattern as the fore colour: the setter repaints LockedCols, and the profile stores the
    ''' value as an ARGB integer.
    ''' </summary>
    Friend Property SolteViklockedColumnBackColor() As System.Drawing.Color
        Get
            Return m_SolteViklockedColumnBackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Dim c As Column
            For Each c In LockedCols
                c.Style.BackColor = value
            Next
            m_SolteViklockedColumnBackColor = value
        End Set
    End Property
    Private m_SolteViklockedColumnBackColor As System.Drawing.Color

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Sets up an empty grid: columns come only from ApplyCONFIG, and AutoResize is off so widths
    ''' come from the profile.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Declare font
        Dim deffont As New System.Drawing.Font("Tahoma", 8.25!)
        ' Assign font to the grid
        MyBase.Font = deffont
        MyBase.Cols.Count = 0
        MyBase.AutoResize = False
        MyBase.ShowCursor = True

        'build translation dictionary
        BuildTranslationDictionary()
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Does nothing until a schema is loaded, and raises no error in that case.
    ''' </summary>
    Public Sub SolteVikshowCONFIGdialog()
        If bSchemaActive Then
            ' Using disposes the dialog after the modal call returns; the dialog works on this
            ' grid through thisSolteVik.
            Using D As New frmConfigDlg
                D.thisSolteVik = Me
                D.ShowDialog()
            End Using
        End If
    End Sub

    Public Sub SolteVikLoadSCHEMA(ByVal FLEXname As String, ByVal USERname As String)
        If String.IsNullOrEmpty(SolteVikconfigDB) Then 'if no db is available - take bp_config.bp3db in system folder by convention
            SolteVikconfigDB = WinPfad("SYSTEM", False) & "BP_CONFIG.BP3DB"
        End If
        If Not UexistNet(SolteVikconfigDB, False, False) Then 'check if db exists - if not raise exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.DataBaseNotFound)
            Exit Sub
        End If


        ' The database is checked before the name, so a missing file is reported even when
        ' FLEXname is empty too.
        If String.IsNullOrEmpty(FLEXname) Then 'no flexname set
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.FLEXnameNotSet)
            Exit Sub
        Else

            If String.IsNullOrEmpty(USERname) Then
                ' Placeholder user, so single-user setups still get a user-profile row and a
                ' custom profile name.
                USERname = "SINGLEUSER"
            End If

            ' The configuration is loaded first because it sets SolteVikname, which the profile
            ' lookups below need.
            Dim curConfig As clsSolteVikSerializationClasses.clsFLEXCONFIG = LoadCONFIG(FLEXname)
            If curConfig Is Nothing Then Exit Sub

            ' GetUserProfileName returns "$DEFAULT" when the user has no recorded choice. The
            ' chain is then "$DEFAULT", "[USER§CUSTOM]", "$DEFAULT" again. A profile whose XML is
            ' empty or unreadable also yields Nothing after its own error event, and the chain
            ' continues.
            Dim curProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE = LoadPROFILE(GetUserProfileName(FLEXname, USERname))

            ' Only when all three attempts return Nothing does the load stop with
            ' DefaultProfileNotFound.
            If curProfile Is Nothing Then
                'if user profile was not found load custom profile of user
                curProfile = LoadPROFILE("[" & USERname & "§CUSTOM]")
                If curProfile Is Nothing Then
                    'if custom profile was not found load default profile
                    curProfile = LoadPROFILE("$DEFAULT")
                    If curProfile Is Nothing Then
                        RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.DefaultProfileNotFound)
                        Exit Sub
                    End If
                End If
            End If

            ' The grid is hidden while it is rebuilt. ApplyCONFIG must run before ApplyPROFILE,
            ' because the profile finds its columns by name in Cols and CONFIGcols, and skips a
            ' name the configuration lacks.
            MyBase.Visible = False
            ApplyCONFIG(curConfig)
            ApplyPROFILE(curProfile)
            ' Assigned to the backing field of the read-only property; SavePROFILE,
            ' SolteVikChangeProfile and UpdateFlexUserProfilesDB read it later.
            _SolteVikuserName = USERname
            ' From here on, layout changes are saved to the database rather than raised as
            ' SolteVikProfileModified.
            bIsDbProfile = True
            bSchemaActive = True
            MyBase.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Loads a configuration and profile supplied as objects and reads nothing from the database.
    ''' The two must match by configuration Name and profile associatedCONFIG.
    ''' </summary>
    Public Sub SolteVikLoadSCHEMA(ByVal config As clsSolteVikSerializationClasses.clsFLEXCONFIG, ByVal profile As clsSolteVikSerializationClasses.clsFLEXPROFILE)
        If config.Name <> profile.associatedCONFIG Then
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ProfileNotCompatibleWithActiveFlexSchema)
            Exit Sub
        End If
        MyBase.Visible = False
        ApplyCONFIG(config)
        ApplyPROFILE(profile)
        ' A profile passed in from code has no user and no database row. Later changes are
        ' reported through SolteVikProfileModified instead of being saved.
        _SolteVikuserName = Nothing
        bIsDbProfile = False
        bSchemaActive = True
        MyBase.Visible = True
    End Sub

    ''' <summary>
    ''' Switches the profile of an already loaded schema by name, accepting either display names or
    ''' stored names.
    ''' </summary>
    Public Sub SolteVikChangeProfile(ByVal ProfileName As String)
        If Not bSchemaActive Then
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.NoFlexSchemaLoaded)
            Exit Sub
        End If

        ' The translated display names shown to the user are mapped back to the stored keys. This
        ' is the reverse of SolteVikprofileName.
        If ProfileName = TrtDict("Standardprofil") Then
            ProfileName = "$DEFAULT"
        ElseIf ProfileName = TrtDict("Benutzerdefiniert") Then
            ' Uses the stored user name, so this is Nothing-based when the schema was loaded from
            ' objects.
            ProfileName = "[" & SolteVikuserName & "§CUSTOM]"
        End If

        ' LoadPROFILE filters by the SolteVikname of the schema already loaded, so only profiles
        ' of that configuration are found.
        Dim curProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE = LoadPROFILE(ProfileName)

        If curProfile Is Nothing Then
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ProfileNotFound)
            Exit Sub
        End If

        ApplyPROFILE(curProfile)
        ' The choice is recorded as the user's current profile, so the next SolteVikLoadSCHEMA
        ' opens it.
        UpdateFlexUserProfilesDB(ProfileName)
        ' A profile chosen here is a database profile, so later edits are saved instead of raised
        ' as events.
        bIsDbProfile = True
    End Sub

    ''' <summary>
    ''' Returns display names with the default first, the user's custom profile second, and the rest
    ''' in query order. Example: rows "Wide", "$DEFAULT", "[U§CUSTOM]" give tmpRV {"Wide", Std,
    ''' Custom}, reorderLookup {1, 2}, and RV {Std, Custom, "Wide"}.
    ''' </summary>
    Public Function SolteVikGetAvailableProfileNames(ByVal FLEXname As String, ByVal UserName As String) As String()
        Dim RV() As String = {}
        Dim tmpRV() As String
        ' Slot 0 holds the row index of the default profile and slot 1 that of the custom profile.
        Dim reorderLookup() As Integer = {-1, -1} '-1 --> Profile not found in list
        Dim reorderIndex As Integer = 0

        ' Either name empty yields an empty array, not Nothing, so callers can bind it directly.
        If String.IsNullOrEmpty(FLEXname) Or String.IsNullOrEmpty(UserName) Then Return RV

        'retrieve list of all available profiles for flexschema
        Dim SQL As String = "SELECT PROFILENAME FROM FLEXPROFILES WHERE FLEXNAME = '" & FLEXname.Replace("'", "''") & "' AND (ISTALLGEMEIN=TRUE OR PROFILENAME='[" & UserName.Replace("'", "''") & "§CUSTOM]')"
        Dim list As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(SolteVikconfigDB, SQL)


        ' No matching rows also yields the empty array.
        If list.Count = 0 Then Return RV
        ReDim RV(list.Count - 1)

        ' tmpRV keeps query order so that row indexes in reorderLookup stay valid for both passes.
        ReDim tmpRV(list.Count - 1)
        For i As Integer = 0 To list.Count - 1
            If CType(list(i)("PROFILENAME"), String) = "$DEFAULT" Then
                tmpRV(i) = TrtDict("Standardprofil")
                reorderLookup(0) = i
            ElseIf CType(list(i)("PROFILENAME"), String).EndsWith("§CUSTOM]") Then
                tmpRV(i) = TrtDict("Benutzerdefiniert")
                reorderLookup(1) = i
            Else
                tmpRV(i) = CType(list(i)("PROFILENAME"), String)
            End If
        Next

        ' First pass: copies the default and then the custom name, each only if it was found.
        For i As Integer = 0 To 1
            If reorderLookup(i) > -1 Then
                RV(reorderIndex) = tmpRV(reorderLookup(i))
                reorderIndex += 1
            End If
        Next

        ' Second pass: copies the remaining names in query order, skipping the indexes already
        ' placed.
        For i As Integer = 0 To tmpRV.Length - 1
            If i = reorderLookup(0) Or i = reorderLookup(1) Then Continue For
            RV(reorderIndex) = tmpRV(i)
            reorderIndex += 1
        Next

        Return RV
    End Function

#End Region

#Region " Private/Friend Methods "

    ''' <summary>
    ''' Each failure stage raises its own code and returns Nothing. The caller only tests for
    ''' Nothing, because the reason has already been reported.
    ''' </summary>
    Private Function LoadCONFIG(ByVal configName As String) As clsSolteVikSerializationClasses.clsFLEXCONFIG

        'get the CONFIGURATION
        Dim basefc As New cBaseFLEXCONFIG
        basefc.FullDatabaseName = SolteVikconfigDB
        basefc.FLEXNAME = configName
        basefc.Laden()
        ' ID 0 after Laden means no row matched FLEXNAME.
        If basefc.ID = 0 Then
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.GridConfigurationNotFound)
            Return Nothing
        End If

        Dim memoryStream As MemoryStream
        Try
            ' The MemoryStream constructor throws on a null byte array, which is how an empty
            ' XMLDATA column is detected.
            memoryStream = New MemoryStream(basefc.XMLDATA)
        Catch ex As Exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ConfigurationXmlIsEmpty)
            Return Nothing
        End Try

        Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(clsSolteVikSerializationClasses.clsFLEXCONFIG))

        Dim config As clsSolteVikSerializationClasses.clsFLEXCONFIG
        Try
            config = CType(mySerializer.Deserialize(memoryStream), clsSolteVikSerializationClasses.clsFLEXCONFIG)
        Catch ex As Exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ConfigurationXmlDeserializationERROR)
            Return Nothing
        End Try

        memoryStream.Close()

        ' LoadPROFILE filters by SolteVikname, so this must be set before any profile is loaded.
        _SolteVikname = config.Name
        Return config
    End Function

    ''' <summary>
    ''' Rebuilds the columns from scratch. Clearing the grid, CONFIGcols and LockedCols first keeps
    ''' a reload from adding duplicate dictionary keys, which would throw.
    ''' </summary>
    Private Sub ApplyCONFIG(ByVal config As clsSolteVikSerializationClasses.clsFLEXCONFIG)

        MyBase.Cols.Count = 0
        CONFIGcols.Clear()
        LockedCols.Clear()

        Dim col As clsSolteVikSerializationClasses.clsFLEXCONFIGcolumn
        For Each col In config.Columns
            ' Each grid column keeps its configuration object in UserData, which KeyPressEdit
            ' reads for DBcolumnSize.
            Dim X As Column = MyBase.Cols.Add
            X.UserData = col
            X.Name = col.Name
            ' Type.GetType returns Nothing for a type name it cannot resolve, leaving the column
            ' without a data type.
            X.DataType = Type.GetType(col.DataType)
            X.Caption = col.Caption
            X.AllowEditing = Not col.Locked
            If col.Locked Then LockedCols.Add(MyBase.Cols(col.Name))
            CONFIGcols.Add(col.Name, col)
        Next

        ' The first NumFixedCols columns become fixed header columns; the loop below right-aligns
        ' their images.
        MyBase.Cols.Fixed = config.NumFixedCols

        _SolteVikname = config.Name

        For i As Integer = 0 To MyBase.Cols.Fixed - 1
            MyBase.Cols(i).ImageAlign = ImageAlignEnum.RightCenter
        Next

    End Sub

    ''' <summary>
    ''' A missing row returns Nothing without an event, unlike empty or unreadable XML. This lets
    ''' SolteVikLoadSCHEMA fall back quietly.
    ''' </summary>
    Friend Function LoadPROFILE(ByVal ProfileName As String) As clsSolteVikSerializationClasses.clsFLEXPROFILE

        'get the PROFILE of the specified user
        Dim basefp As New cBaseFLEXPROFILES
        basefp.FullDatabaseName = SolteVikconfigDB
        basefp.FLEXNAME = SolteVikname
        basefp.PROFILENAME = ProfileName
        basefp.Laden()
        If basefp.ID = 0 Then Return Nothing

        Dim memoryStream As MemoryStream
        Try
            memoryStream = New MemoryStream(basefp.XMLDATA)
        Catch ex As Exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ProfileXmlIsEmpty)
            Return Nothing
        End Try

        Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(clsSolteVikSerializationClasses.clsFLEXPROFILE))

        Dim savedProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE
        Try
            savedProfile = CType(mySerializer.Deserialize(memoryStream), clsSolteVikSerializationClasses.clsFLEXPROFILE)
        Catch ex As Exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ProfileXmlDeserializationERROR)
            Return Nothing
        End Try

        memoryStream.Close()

        Return savedProfile
    End Function

    ''' <summary>
    ''' The shared default is never overwritten by a user's change; the first change forks it.
    ''' Example: user "SINGLEUSER" edits while on "$DEFAULT". The profile is saved as
    ''' "[SINGLEUSER§CUSTOM]" with ISTALLGEMEIN False, recorded as the user's choice, and the
    ''' profile list event is raised.
    ''' </summary>
    Friend Sub SavePROFILE(ByVal profile As clsSolteVikSerializationClasses.clsFLEXPROFILE)

        'Warning: SolteViksaveProfileChanges() should override each function normally saving a profile!!

        If Not SolteViksaveProfileChanges Then Exit Sub


        If profile.Name = "$DEFAULT" Then
            ' The object is renamed in place. Since UpdateCurrentProfile passes currentProfile,
            ' the grid's current profile becomes the custom one.
            profile.Name = "[" & SolteVikuserName & "§CUSTOM]"
            ProfileSwitched = True
        End If

        Dim basefp As New cBaseFLEXPROFILES
        basefp.FullDatabaseName = SolteVikconfigDB
        basefp.FLEXNAME = SolteVikname
        basefp.PROFILENAME = profile.Name
        ' Names ending in §CUSTOM] are per-user rows, and all others are shared.
        ' SolteVikGetAvailableProfileNames relies on this flag to list shared profiles plus only
        ' this user's custom one.
        basefp.ISTALLGEMEIN = Not profile.Name.EndsWith("§CUSTOM]")

        Dim mySerializer As XmlSerializer = New XmlSerializer(GetType(clsSolteVikSerializationClasses.clsFLEXPROFILE))
        Dim memoryStream As MemoryStream
        Dim memoryStreamReader As StreamReader

        ' The profile is serialized into memory, read back as text, and stored as UTF-16 bytes via
        ' Encoding.Unicode. LoadPROFILE hands those bytes back to the deserializer.
        memoryStream = New MemoryStream()

        Try
            mySerializer.Serialize(memoryStream, profile)
        Catch ex As Exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ProfileXmlSerializationERROR)
            Exit Sub
        End Try

        ' Serialize leaves the position at the end, so without the rewind ReadToEnd would return
        ' an empty string.
        memoryStream.Position = 0
        memoryStreamReader = New StreamReader(memoryStream)

        basefp.XMLDATA = System.Text.Encoding.Unicode.GetBytes(memoryStreamReader.ReadToEnd())
        Try
            basefp.Speichern()
        Catch ex As Exception
            RaiseEvent SolteVikCriticalERROR(SolteVikExceptionEnum.ErrorWhileSavingProfileToDB)
            ' On a failed save the rename is undone, so the profile still names the default. The
            ' user choice is not updated and no list event is raised.
            If ProfileSwitched Then
                profile.Name = "$DEFAULT"
                ProfileSwitched = False
            End If
        End Try
        memoryStream.Close()

        ' Only after a successful save of a renamed profile: the user's choice is pointed at the
        ' new custom profile and the list is refreshed.
        If ProfileSwitched Then
            ProfileSwitched = False
            UpdateFlexUserProfilesDB(profile.Name)
            RaiseEvent SolteVikListOfAvailableProfilesChanged(SolteVikGetAvailableProfileNames(SolteVikname, SolteVikuserName))
        End If
    End Sub

    ''' <summary>
    ''' Snapshots the grid under the current profile's name and replaces currentProfile with the
    ''' snapshot. A database profile is saved, and a code profile is handed to the host through the
    ''' event.
    ''' </summary>
    Friend Sub UpdateCurrentProfile()
        If Not bSchemaActive Then Exit Sub
        currentProfile = CreatePROFILE(currentProfile.Name)

        If bIsDbProfile Then
            SavePROFILE(currentProfile)
        Else
            RaiseEvent SolteVikProfileModified(currentProfile)
        End If
    End Sub

    ''' <summary>
    ''' Removes the named row for the current schema, then raises the refreshed list; currentProfile
    ''' is left as it is.
    ''' </summary>
    Friend Sub DeletePROFILE(ByVal ProfileName As String)
        Dim basefp As New cBaseFLEXPROFILES
        basefp.FullDatabaseName = SolteVikconfigDB
        basefp.FLEXNAME = SolteVikname
        basefp.PROFILENAME = ProfileName
        basefp.Loeschen()

        RaiseEvent SolteVikListOfAvailableProfilesChanged(SolteVikGetAvailableProfileNames(SolteVikname, SolteVikuserName))
    End Sub

    ''' <summary>
    ''' Existence is tested by loading the row; ID 0 means absent.
    ''' </summary>
    Friend Function PROFILEexist(ByVal ProfileName As String) As Boolean

        Dim basefp As New cBaseFLEXPROFILES
        basefp.FullDatabaseName = SolteVikconfigDB
        basefp.FLEXNAME = SolteVikname
        basefp.PROFILENAME = ProfileName
        basefp.Laden()
        If basefp.ID = 0 Then Return False Else Return True

    End Function

    ''' <summary>
    ''' Captures the grid's current layout as a profile tied to the current configuration name. It
    ''' is the counterpart of ApplyPROFILE, which reads back each value stored here.
    ''' </summary>
    Friend Function CreatePROFILE(ByVal ProfileName As String) As clsSolteVikSerializationClasses.clsFLEXPROFILE

        Dim newProfile As New clsSolteVikSerializationClasses.clsFLEXPROFILE
        newProfile.Name = ProfileName
        newProfile.associatedCONFIG = SolteVikname

        newProfile.strStyles = MyBase.Styles.BuildString(True)

        newProfile.DefaultColumnWidth = MyBase.Cols.DefaultSize
        newProfile.DefaultRowHeight = MyBase.Rows.DefaultSize

        ' Colours are stored as ARGB integers for the XML; ApplyPROFILE turns them back with
        ' Color.FromArgb.
        newProfile.LockedColumnForeColor = SolteViklockedColumnForeColor.ToArgb
        newProfile.LockedColumnBackColor = SolteViklockedColumnBackColor.ToArgb

        newProfile.NumFrozenCols = MyBase.Cols.Frozen

        Dim c As clsSolteVikSerializationClasses.clsFLEXPROFILEcolumn

        ' Every grid column is recorded, fixed ones included, and Index records its position for
        ' ApplyPROFILE's Move.
        For Each col As Column In MyBase.Cols
            c = New clsSolteVikSerializationClasses.clsFLEXPROFILEcolumn
            c.Name = col.Name
            c.Index = col.Index
            c.Caption = col.Caption
            c.Format = col.Format
            c.Width = col.Width
            c.Alignment = col.TextAlign
            c.Visible = col.Visible
            newProfile.Columns.Add(c)
        Next

        Return newProfile
    End Function

    ''' <summary>
    ''' Applies a profile on top of the columns ApplyCONFIG created. Columns are found by name, so
    ''' ApplyCONFIG must have run first.
    ''' </summary>
    Friend Sub ApplyPROFILE(ByVal profile As clsSolteVikSerializationClasses.clsFLEXPROFILE)

        MyBase.Styles.ParseString(profile.strStyles)

        MyBase.Cols.DefaultSize = profile.DefaultColumnWidth
        MyBase.Rows.DefaultSize = profile.DefaultRowHeight

        ' These assign the backing fields rather than the setters. Only locked columns named in
        ' the profile are then recoloured, in the loop below.
        m_SolteViklockedColumnForeColor = Color.FromArgb(profile.LockedColumnForeColor)
        m_SolteViklockedColumnBackColor = Color.FromArgb(profile.LockedColumnBackColor)

        MyBase.Cols.Frozen = profile.NumFrozenCols

        Dim col As clsSolteVikSerializationClasses.clsFLEXPROFILEcolumn
        For Each col In profile.Columns
            ' Profile columns the current configuration lacks are skipped, so a profile from a
            ' changed configuration still applies.
            If Not CONFIGcols.ContainsKey(col.Name) Then Continue For
            ' The target index is clamped to the last column. For example, with 5 columns a saved
            ' Index of 7 moves the column to 4. Columns are moved in profile order, so a later
            ' move can shift an earlier one.
            MyBase.Cols(col.Name).Move(Min(col.Index, MyBase.Cols.Count - 1))
            MyBase.Cols(col.Name).Caption = col.Caption
            MyBase.Cols(col.Name).Format = col.Format
            MyBase.Cols(col.Name).Width = col.Width
            MyBase.Cols(col.Name).TextAlign = col.Alignment
            ' A column shows only if the configuration allows it and the profile shows it.
            MyBase.Cols(col.Name).Visible = CONFIGcols(col.Name).UserVisible And col.Visible
            If CONFIGcols(col.Name).Locked Then
                MyBase.Cols(col.Name).Style.ForeColor = SolteViklockedColumnForeColor
                MyBase.Cols(col.Name).Style.BackColor = SolteViklockedColumnBackColor
            End If
        Next

        currentProfile = profile  'eingefügt wegen EVENT

    End Sub

    ''' <summary>
    ''' Every key read elsewhere as TrtDict(...) must be added here, or that lookup throws.
    ''' </summary>
    Private Sub BuildTranslationDictionary()
        TrtDict = New Dictionary(Of String, String)
        TrtDict.Add("Standardprofil", Trt("Standardprofil"))
        TrtDict.Add("Benutzerdefiniert", Trt("Benutzerdefiniert"))
        TrtDict.Add("Das Setzen der Farbe für 3D-Rahmen wird nicht unterstützt", Trt("Das Setzen der Farbe für 3D-Rahmen wird nicht unterstützt"))
        TrtDict.Add("Schrift", Trt("Schrift"))
        TrtDict.Add("Alle Schrifteinstellungen", Trt("Alle Schrifteinstellungen"))
        TrtDict.Add("Linien", Trt("Linien"))
        TrtDict.Add("Linienart", Trt("Linienart"))
        TrtDict.Add("Datenblatt", Trt("Datenblatt"))
        TrtDict.Add("Titelzeile", Trt("Titelzeile"))
        TrtDict.Add("Farbe", Trt("Farbe"))
        TrtDict.Add("Hintergrund", Trt("Hintergrund"))
        TrtDict.Add("Linienfarbe", Trt("Linienfarbe"))
        TrtDict.Add("Vordergrund", Trt("Vordergrund"))
        TrtDict.Add("alternierte Datenzeilen", Trt("alternierte Datenzeilen"))
        TrtDict.Add("fixierte Spalten", Trt("fixierte Spalten"))
        TrtDict.Add("gesperrte Datenzeilen", Trt("gesperrte Datenzeilen"))
        TrtDict.Add("ohne Arbeitsblatt", Trt("ohne Arbeitsblatt"))
        TrtDict.Add("selektierte Datenzeilen", Trt("selektierte Datenzeilen"))
        TrtDict.Add("Nr.", Trt("Nr."))
        TrtDict.Add("Beispieltext", Trt("Beispieltext"))
        TrtDict.Add("Aktuelles Profil geändert! - Möchten Sie speichern?", Trt("Aktuelles Profil geändert! - Möchten Sie speichern?"))
        TrtDict.Add("Ungültige Bezeichnung", Trt("Ungültige Bezeichnung"))
        TrtDict.Add("Profil bereits vorhanden!", Trt("Profil bereits vorhanden!"))
        TrtDict.Add("Möchten Sie folgendes Profil wirklich löschen?", Trt("Möchten Sie folgendes Profil wirklich löschen?"))
        TrtDict.Add("Unbestimmt", Trt("Unbestimmt"))
        TrtDict.Add("Ganzzahl", Trt("Ganzzahl"))
        TrtDict.Add("Zeichenfolge", Trt("Zeichenfolge"))
        TrtDict.Add("Datum", Trt("Datum"))
        TrtDict.Add("Ja/Nein", Trt("Ja/Nein"))
        TrtDict.Add("Dezimal-Zahl", Trt("Dezimal-Zahl"))
        TrtDict.Add("Gleitkomma-Zahl", Trt("Gleitkomma-Zahl"))
        TrtDict.Add("Links", Trt("Links"))
        TrtDict.Add("Mitte", Trt("Mitte"))
        TrtDict.Add("Rechts", Trt("Rechts"))
        TrtDict.Add("Allgemein", Trt("Allgemein"))
        TrtDict.Add("Oben", Trt("Oben"))
        TrtDict.Add("Unten", Trt("Unten"))
        TrtDict.Add("Einstellung", Trt("Einstellung"))
        TrtDict.Add("Wert", Trt("Wert"))
        TrtDict.Add("Fixiert", Trt("Fixiert"))
        TrtDict.Add("Spalte", Trt("Spalte"))
        TrtDict.Add("Feldname", Trt("Feldname"))
        TrtDict.Add("Beschriftung", Trt("Beschriftung"))
        TrtDict.Add("Anzeigen", Trt("Anzeigen"))
        TrtDict.Add("Formatierung", Trt("Formatierung"))
        TrtDict.Add("Feldtyp", Trt("Feldtyp"))
        TrtDict.Add("Feldlänge", Trt("Feldlänge"))
        TrtDict.Add("Ausrichtung", Trt("Ausrichtung"))
        TrtDict.Add("Einstellungen", Trt("Einstellungen"))
        TrtDict.Add("für Tabelle", Trt("für Tabelle"))
        TrtDict.Add("Profile", Trt("Profile"))
        TrtDict.Add("Layout", Trt("Layout"))
        TrtDict.Add("Datenfelder", Trt("Datenfelder"))
        TrtDict.Add("Einstellungsvorschau", Trt("Einstellungsvorschau"))
        TrtDict.Add("Übernehmen", Trt("Übernehmen"))
        TrtDict.Add("Abbrechen", Trt("Abbrechen"))
        TrtDict.Add("Speichert das aktuelle Profil", Trt("Speichert das aktuelle Profil"))
        TrtDict.Add("Löscht das aktuelle Profil", Trt("Löscht das aktuelle Profil"))
    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Records which profile the user last chose for this schema; GetUserProfileName reads it on
    ''' the next database load.
    ''' </summary>
    Friend Sub UpdateFlexUserProfilesDB(ByVal ProfileName As String)
        Dim base As New cBaseFLEXUSERPROFILES

        base.FullDatabaseName = SolteVikconfigDB
        base.FLEXNAME = SolteVikname
        base.USERNAME = SolteVikuserName
        base.PROFILENAME = ProfileName

        base.Speichern()

    End Sub

    ''' <summary>
    ''' Returns the recorded profile name, or "$DEFAULT" when the user has no row for this schema.
    ''' </summary>
    Private Function GetUserProfileName(ByVal FLEXname As String, ByVal USERname As String) As String

        Dim baseUP As New cBaseFLEXUSERPROFILES
        baseUP.FullDatabaseName = SolteVikconfigDB
        baseUP.FLEXNAME = FLEXname
        baseUP.USERNAME = USERname
        baseUP.Laden()

        If baseUP.ID <> 0 Then
            Return baseUP.PROFILENAME
        Else
            Return "$DEFAULT"
        End If

    End Function

    ''' <summary>
    ''' A VB event can only be raised inside its declaring class, so other classes raise
    ''' SolteVikCriticalERROR through this method.
    ''' </summary>
    Friend Sub RaiseSolteVikException(ByVal [Exception] As SolteVikExceptionEnum)
        RaiseEvent SolteVikCriticalERROR([Exception])
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Drag, resize and freeze each persist at once through UpdateCurrentProfile, which does
    ''' nothing before a schema is loaded.
    ''' </summary>
    Private Sub SolteVik_AfterDragColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.DragRowColEventArgs) Handles Me.AfterDragColumn
        UpdateCurrentProfile()
    End Sub

    Private Sub SolteVik_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.AfterResizeColumn
        UpdateCurrentProfile()
    End Sub

    Private Sub SolteVik_AfterFreezeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Me.AfterFreezeColumn
        UpdateCurrentProfile()
    End Sub

    ''' <summary>
    ''' Caps typed input at the configured DBcolumnSize. Example: with a size of 10 and 10
    ''' characters already in the editor, the next printable key cuts the text to 10 characters,
    ''' ends editing and shows the message.
    ''' </summary>
    Private Sub SolteVik_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles Me.KeyPressEdit
        ' Control characters such as backspace always pass through, so the user can still shorten
        ' text at the limit.
        If Char.IsControl(e.KeyChar) Then
            e.Handled = False
            Exit Sub
        End If
        If Editor IsNot Nothing Then
            ' Keys outside the data area (fixed rows or columns, or out-of-range indexes) are not
            ' checked.
            If e.Col < Cols.Fixed OrElse
               e.Col > Cols.Count - 1 OrElse
               e.Row < Rows.Fixed OrElse
               e.Row > Rows.Count - 1 Then
                Exit Sub
            End If

            'check if use can not enter more than the available characters defined on dbcolumnsize
            Dim FlexColumn As Column = Cols(e.Col)
            ' Columns without configuration UserData have no limit; a failed cast is swallowed by
            ' the Catch below.
            If FlexColumn IsNot Nothing AndAlso FlexColumn.UserData IsNot Nothing Then

                Dim CONFIGcol As clsSolteVikSerializationClasses.clsFLEXCONFIGcolumn = Nothing
                Try
                    CONFIGcol = CType(FlexColumn.UserData, clsSolteVikSerializationClasses.clsFLEXCONFIGcolumn)
                    ' A size of 0 or less means unlimited.
                    If CONFIGcol.DBcolumnSize > 0 Then
                        Dim DbColumnMaxLength As Integer = CONFIGcol.DBcolumnSize
                        If Editor IsNot Nothing AndAlso
                            Editor.Text.Length >= DbColumnMaxLength Then
                            Editor.Text = Editor.Text.Substring(0, DbColumnMaxLength)
                            FinishEditing(False)
                            MsgBox(Trt("Die maximale Eingabelänge für dieses Feld ist überschritten."), MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, CONFIGcol.Caption)
                        End If
                    End If
                Catch ex As Exception
                    'we are fine here
                End Try
            End If
        End If
    End Sub

#End Region

End Class
