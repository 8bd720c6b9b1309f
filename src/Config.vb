Imports Microsoft
Public Class Config

    Private AM As ActManager

    Private INIFile As String

    Public ActMailFieldName As String
    Public AttachedMailsFolder As String
    Public TempMailsFolder As String
    Public ScanInterval As Integer

    Public Sub New(ByVal ActManager As ActManager)
        AM = ActManager
        ' The INI file is always read from the PlugIns folder under the application's startup
        ' path.
        INIFile = Application.StartupPath & "\PlugIns\ActeMailConnect.ini"
    End Sub

    Public Sub ReadConfig()

        ActMailFieldName = INIRead("General", "ActMailFieldName", "TBL_CONTACT.BUSINESS_EMAIL")
        AttachedMailsFolder = INIRead("General", "AttachedMailsFolder", "AttachedMails")
        TempMailsFolder = INIRead("General", "TempMailsFolder", "TempMails")

        ' Val reads only a leading number, so text like "abc" gives 0. CInt rounds, so "2.7" gives
        ' 3.
        ScanInterval = CInt(Val(INIRead("General", "ScanInterval", "2")))
        ' Keeps the interval at 1 or more, including for missing or non-numeric entries.
        If ScanInterval < 1 Then
            ScanInterval = 1
        End If

        ' Relative folder names are resolved only after reading, so the INI file may hold either
        ' form.
        AttachedMailsFolder = BuildAbsolutePath(AttachedMailsFolder)
        TempMailsFolder = BuildAbsolutePath(TempMailsFolder)

    End Sub

    Public Function BuildAbsolutePath(ByVal strFolder As String) As String
        Dim Folder As String = strFolder.Trim

        ' Every returned path ends in a backslash, so callers can append a file name directly.
        If Not Folder.EndsWith("\") Then
            Folder = Folder & "\"
        End If
        ' A drive letter ("C:\...") or a UNC prefix ("\\server") counts as absolute. Anything else
        ' goes under StartupPath\Plugins, e.g. "TempMails" becomes StartupPath &
        ' "\Plugins\TempMails\".
        If Mid(Folder, 2, 1) = ":" Or Mid(Folder, 2, 1) = "\" Then
            Return Folder
        Else
            Return Application.StartupPath & "\Plugins\" & Folder
        End If
    End Function

    Public Sub WriteConfig()

        INIWrite("General", "ActMailFieldName", ActMailFieldName)
        INIWrite("General", "AttachedMailsFolder", AttachedMailsFolder)
        INIWrite("General", "TempMailsFolder", TempMailsFolder)
        INIWrite("General", "ScanInterval", CStr(ScanInterval))

    End Sub


    Private Function INIRead(ByVal Section As String, ByVal Title As String, ByVal Standard As String) As String

        Dim Size As Integer
        Dim S As String

        S = Space(1024)

        ' The API writes into the padded buffer and returns the number of characters copied,
        ' without the terminator. Values longer than the buffer are cut to 1023 characters. A
        ' missing key yields Standard.
        Size = GetPrivateProfileString(Section, Title, Standard, S, 1024, INIFile)
        Return S.Substring(0, Size)

    End Function

    Private Sub INIWrite(ByVal Section As String, ByVal Title As String, ByVal Value As String)


        WritePrivateProfileString(Section, Title, Value, INIFile)

    End Sub


    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpString As String, _
        ByVal lpFileName As String) As Integer

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
        ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer

    'Mit dieser Funktion kann ein Eintrag aus der Datei 'Datei' ausgelesen werden.
    Function IniReadString(ByVal Sektion As String, ByVal Titel As String, ByVal Vorgabe As String, ByVal Laenge As Short, ByVal Datei As String) As String
        'Zeichenkette, die den Wert enthält, der ausgelesen werden soll.
        Dim Inhalt As String
        'Rückgabewert der API-Funktion: Anzahl der gelesenen Zeichen.
        Dim lRet As Integer
        'Es wird Speicher für die Übergabeparameter der API-Funktion reserviert.
        Inhalt = Space(Laenge + 1)
        'Auslesen des Wertes
        lRet = GetPrivateProfileString(Sektion, Titel, Vorgabe, Inhalt, Laenge, Datei)
        'Der ermittelte Wert wird als Funktionsergebnis zurückgegeben.
        IniReadString = Inhalt.Substring(0, lRet)
    End Function

    'Mit dieser Funktion kann eine Zeichenkette in die Datei 'Datei' geschrieben werden.
    Function IniWriteString(ByVal Sektion As String, ByVal Titel As String, ByVal Inhalt As String, ByVal Datei As String) As Integer
        'Rückgabewert der Funktion, zur Überprüfung des Erfolges der API-Funktion.
        Dim lRet As Integer
        'Der Inhalt wird in die INI-Datei geschrieben.
        lRet = WritePrivateProfileString(Sektion, Titel, Inhalt, Datei)
        'Die Funktion liefert Erfolg oder Mißerfolg zurück.
        IniWriteString = lRet
    End Function
End Class
