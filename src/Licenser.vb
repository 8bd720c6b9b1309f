''' <summary>
''' Loads an XML license file, decodes numeric fields from hex segments of its registration key, and
''' rebuilds the expected key from the names and those fields to decide whether the program is
''' licensed. Each constructor calls Validate, which calls Load, which fills the names and key, then
''' runs GetDataFromKey and ValidateKey in that order. All of these share the _KeyData structure. A
''' "Full Demo until : " name line is rewritten with a marker so Validate can parse a trial end
''' date. After that, Licensed also requires that the trial has not expired.
''' </summary>
Public Structure LicKeyData
    Public Name1 As String
    Public Name2 As String
    Public Name3 As String
    Public OrgName3 As String
    Public Key As String
    Public ProductID As Integer
    Public Licenses As Integer
    Public Serial As Integer
    Public VersionMajor As Integer
    Public VersionMinor As Integer
End Structure

Public Class Licenser
    Private _ProductID As Integer
    Private _KeyFileName As String
    Private _Licensed As Boolean = False
    Private _KeyData As LicKeyData
    ''' <summary>
    ''' Year 1900 is the sentinel for "no trial limit"; IsTrialLimited checks only the year.
    ''' </summary>
    Private _TrialLimitDate As Date = New Date(1900, 1, 1)
    Public KeyNotValid As Boolean = False

    Public ReadOnly Property KeyData() As LicKeyData
        Get
            Return _KeyData
        End Get
    End Property

    Public ReadOnly Property IsTrialLimited() As Boolean
        Get
            Return (_TrialLimitDate.Year <> 1900)
        End Get
    End Property

    Public ReadOnly Property IsTrialOver() As Boolean
        Get
            If IsTrialLimited Then
                ' The trial stays valid through the whole limit day and expires at the midnight
                ' that begins the next day.
                Return (Now >= _TrialLimitDate.AddDays(1))
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' When trial-limited, the getter returns true only while the trial is running and the key
    ''' validated. The setter writes the raw flag, which stays subject to that check.
    ''' </summary>
    Public Property Licensed() As Boolean
        Get
            If IsTrialLimited Then
                If Not IsTrialOver And _Licensed Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return (_Licensed)
            End If
        End Get
        Set(ByVal Value As Boolean)
            _Licensed = Value
        End Set
    End Property

    Sub New(ByVal ProductID As Integer)
        _ProductID = ProductID
        ' With an empty name the XML load fails, the key fields stay unset, and validation leaves
        ' the instance unlicensed.
        _KeyFileName = ""
        Validate()
    End Sub

    Sub New(ByVal ProductID As Integer, ByVal KeyFileName As String)
        _ProductID = ProductID
        _KeyFileName = KeyFileName
        Validate()
    End Sub

    Private Sub Validate()
        Load(_KeyFileName)
        Try
            ' Load has already rewritten a demo name line to end in this marker. Any exception
            ' here, such as a null Name3 or a non-numeric date, is swallowed and leaves the trial
            ' unlimited.
            If _KeyData.Name3.Trim.EndsWith("----time-limited----") Then
                Dim strDate As String = _KeyData.Name3.Trim.Replace("----time-limited----", "")
                ' Expects a two-digit day, a one-character separator, a two-digit month, another
                ' separator and a four-digit year. Any other length is ignored.
                If strDate.Length = 10 Then
                    _TrialLimitDate = New Date( _
                        CInt(strDate.Substring(6, 4)), _
                        CInt(strDate.Substring(3, 2)), _
                        CInt(strDate.Substring(0, 2)))
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Function Load(ByVal strFileName As String) As Boolean
        Dim ret As Boolean = True
        Dim dom As New System.Xml.XmlDocument
        ' With no resolver, no DTD or external entity is fetched while parsing.
        dom.XmlResolver = Nothing
        Try
            dom.Load(strFileName)
            ' Only a root element named exactly "license" is read. Unknown children are ignored,
            ' and a repeated child overwrites the earlier value.
            For Each documentChild As System.Xml.XmlNode In dom.ChildNodes
                If documentChild.NodeType = System.Xml.XmlNodeType.Element Then
                    If documentChild.Name.Equals("license") Then
                        For Each lic As System.Xml.XmlNode In documentChild.ChildNodes
                            If lic.NodeType = System.Xml.XmlNodeType.Element Then
                                If lic.Name.Equals("name1") Then
                                    _KeyData.Name1 = lic.InnerText
                                ElseIf lic.Name.Equals("name2") Then
                                    _KeyData.Name2 = lic.InnerText
                                ElseIf lic.Name.Equals("name3") Then
                                    _KeyData.Name3 = lic.InnerText
                                    ' OrgName3 keeps the text as it appears in the file, while
                                    ' Name3 may be rewritten for trial parsing and hashing.
                                    _KeyData.OrgName3 = _KeyData.Name3
                                    If _KeyData.Name3.StartsWith("Full Demo until : ") Then
                                        _KeyData.Name3 = _KeyData.Name3.Replace("Full Demo until : ", "").Trim & "----time-limited----"
                                    End If
                                ElseIf lic.Name.Equals("regkey") Then
                                    _KeyData.Key = lic.InnerText
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ret = False
        End Try
        ' Decoding and validation run even when loading failed; ret only reports whether the file
        ' was read.
        GetDataFromKey()
        ValidateKey()
        Return ret
    End Function

    Private Sub ValidateKey()
        _Licensed = False
        Try
            If _KeyData.ProductID = _ProductID Then
                ' Only the first 15 characters are compared, case-insensitively, so the trailing
                ' version segment does not affect validity.
                If String.Compare(GetKeyFromData, 0, _KeyData.Key, 0, 15, True) = 0 Then
                    _Licensed = True
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetDataFromKey()
        Dim hex As String
        Try
            ' Key layout: a four-character hash at 0–3, product at 5–6, the licence/serial value
            ' at 7–8 plus 10–13, and the version at 15–18.
            hex = _KeyData.Key.Substring(5, 2)
            _KeyData.ProductID = Convert.ToInt32(hex, 16)
        Catch ex As Exception
            _KeyData.ProductID = 0
        End Try
        Try
            hex = _KeyData.Key.Substring(7, 2) & _KeyData.Key.Substring(10, 4)
            _KeyData.Licenses = Convert.ToInt32(hex, 16)
        Catch ex As Exception
            _KeyData.Licenses = 0
        End Try
        ' The combined value is licences*100000+serial, so 250003 gives 2 licences and serial
        ' 50003.
        _KeyData.Serial = _KeyData.Licenses Mod 100000
        _KeyData.Licenses \= 100000

        Try
            hex = _KeyData.Key.Substring(15, 4)
            _KeyData.VersionMajor = Convert.ToInt32(hex, 16)
        Catch ex As Exception
            _KeyData.VersionMajor = 0
        End Try
        ' The version is packed as major*1000+minor, so 2005 gives version 2.5.
        _KeyData.VersionMinor = _KeyData.VersionMajor Mod 1000
        _KeyData.VersionMajor \= 1000
    End Sub

    Private Function GetKeyFromData() As String
        Dim licsNsrl As Integer = _KeyData.Licenses * 100000 + _KeyData.Serial
        Dim vMajMin As Integer = _KeyData.VersionMajor * 1000 + _KeyData.VersionMinor
        ' Rebuilds the key in the same layout: the hash, a dash, the product and licence digits, a
        ' dash inserted at position 9, then the version.
        Return (CalcNameHash() & "-" & _KeyData.ProductID.ToString("X2") & licsNsrl.ToString("X6")).Insert(9, "-") & "-" & vMajMin.ToString("X4")
    End Function

    Private Function CalcNameHash() As String
        ' The seed mixes the product, the serial divided by licences+10, and the packed version
        ' divided by 10.
        Dim n As Integer = _KeyData.ProductID Xor (_KeyData.Serial \ (_KeyData.Licenses + 10)) Xor ((_KeyData.VersionMajor * 1000 + _KeyData.VersionMinor) \ 10)
        ' Name1 is padded to 90 characters, then Name2 is inserted at 30 and Name3 at 60. The
        ' first 90 characters are read as 45 pairs, and each pair XORs in the product of their low
        ' bytes.
        Dim cn As String = _KeyData.Name1.PadRight(90, " "c)
        cn = cn.Insert(30, _KeyData.Name2)
        cn = cn.Insert(60, _KeyData.Name3)
        Dim first, second As Integer
        For i As Integer = 0 To 44
            first = Convert.ToInt32(cn.Chars(2 * i))
            second = Convert.ToInt32(cn.Chars(2 * i + 1))
            n = n Xor ((first And &HFF) * (second And &HFF))
        Next
        ' Decoded fields and byte products all stay below &H10000, so n is always exactly four hex
        ' digits and the key positions stay aligned.
        Return n.ToString("X4")
    End Function
End Class
