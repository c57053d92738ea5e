''' <summary>
''' Wraps INI-file access, file checks and temp-file naming around Win32 calls declared through
''' Declare. Calletra_Eintrag reads a key from the AldeTra.INI profile; when the key is missing or
''' empty, it returns the caller's default and writes that default back through Calletra_Schreiben,
''' so later reads find it. GetTempFileName asks Windows to create a uniquely named temp file and
''' returns its path. The window-positioning declarations and SWP/HWND constants are there for
''' callers elsewhere.
''' </summary>
Public Module modMyFkt

    Public Const CALLETRA_INI_FILE_NAME As String = "AldeTra.INI"

    ''' <summary>
    ''' The "A" aliases are the ANSI entry points, so strings are marshalled as ANSI and
    ''' lpReturnedString must be a buffer the caller has already sized.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Declare Function GetWinApiTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
    Public Declare Sub SetWindowPos Lib "User32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)
    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As Integer) As Integer

    Public Const HWND_NOTOPMOST As Integer = -2
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public HWND_TOPMOST As Integer = -1

    ''' <summary>
    ''' Returns False for an empty name or a failed delete, and True when the file was deleted or
    ''' did not exist.
    ''' </summary>
    Public Function UnserKillNET(ByRef sDatei As String) As Boolean

        Try
            If sDatei = "" Then Exit Function
            If UexistNET(sDatei) = True Then
                System.IO.File.Delete(sDatei)
            End If
        Catch e As Exception
            UnserKillNET = False
            Exit Function
        End Try
        UnserKillNET = True

    End Function

    Public Function UexistNET(ByVal sFullFilename As String) As Boolean

        ' File.Exists itself gives False for bad paths; the catch turns any other exception into
        ' False as well.
        Try
            If System.IO.File.Exists(sFullFilename) = True Then
                UexistNET = True
            Else
                UexistNET = False
            End If
        Catch e As Exception
            UexistNET = False
        End Try

    End Function

    ''' <summary>
    ''' With wUnique 0, GetTempFileNameA creates an empty file in the directory and returns its
    ''' name, built from up to three prefix characters ("~Be"), a hex number and ".tmp".
    ''' </summary>
    Public Function GetTempFileName() As String

        Dim Temp As String
        Dim TempPath As String
        Dim WindowsTemp As String

        Temp = New String(vbNullChar, 255)
        ' If the tmp environment variable is unset, Environ returns "" and the path given to the
        ' API is empty.
        TempPath = Environ("tmp") 'Temp-Verzeichnis eingeben
        WindowsTemp = "~Bec"
        GetWinApiTempFileName(TempPath, WindowsTemp, 0, Temp)

        If InStr(Temp, vbNullChar) > 0 Then Temp = Left$(Temp, InStr(Temp, vbNullChar) - 1)
        GetTempFileName = Temp

    End Function

    ''' <summary>
    ''' Reads one value from the INI file; a missing or empty key falls back to vSetDefault and
    ''' stores it, while any exception shows a message box and returns "".
    ''' </summary>
    Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vSetDefault As Object) As String

        '// Dient zum Laden eines Eintrags aus der Calletra.Ini.
        '// At the import of an entry from the Calletra.Ini.

        Dim sText As String
        Dim n As Integer
        Dim bpININame As String

        Calletra_Eintrag = ""
        Try
            ' A bare file name with no path makes the profile API look for the file in the Windows
            ' directory.
            bpININame = CALLETRA_INI_FILE_NAME
            sText = New String(vbNullChar, 2000)
            ' The sentinel default lets a missing key be told apart from a real value; n is the
            ' number of characters copied, not counting the terminating null.
            n = GetPrivateProfileString(sAppGruppenname, sAppKey, "Entry Not Found", sText, Len(sText), bpININame)
            ' n = 0 also catches a key that exists with an empty value, e.g. "Key=" yields n = 0
            ' and is treated like a missing key, so the default is written over it.
            If n = 0 Or Left$(sText, n) = "Entry Not Found" Then
                If vSetDefault.ToString <> "" Then
                    Calletra_Eintrag = vSetDefault.ToString
                    n = Calletra_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
                Else
                    Calletra_Eintrag = ""
                End If
            Else
                sText = Left(sText, n)
                Calletra_Eintrag = sText
            End If
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Eintrag -> Exception: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the API result, nonzero on success; a Nothing value returns 0 without writing
    ''' anything.
    ''' </summary>
    Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, ByVal vToSet As Object) As Integer

        '// Dient zum Speichern eines Eintrags in der Calletra.Ini.
        '// At the export of an entry in the Calletra.Ini.

        Dim sText As String
        Dim bpININame As String

        Calletra_Schreiben = False
        Try
            bpININame = CALLETRA_INI_FILE_NAME

            If vToSet Is Nothing Then Exit Function

            sText = vToSet.ToString
            Calletra_Schreiben = WritePrivateProfileString(sAppGruppenname, sAppKey, sText, bpININame)
        Catch ex As Exception
            MsgBox("ModBpININET.Calletra_Schreiben -> Exception: " & ex.Message)
        End Try

    End Function

End Module
