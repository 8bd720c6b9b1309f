Imports System.IO

''' <summary>The licence rules, on key files that the tests write; none of them is valid.</summary>
Public Class LicenserTests

    ''' <summary>
    ''' The XML is written to a temp file, a Licenser is built on it, and the file is deleted. The
    ''' tests read KeyData only after the file is gone, so everything they check is read in the
    ''' constructor.
    ''' </summary>
    Private Shared Function Load(ByVal Xml As String) As Licenser
        Dim Key As String = Path.GetTempFileName
        Try
            File.WriteAllText(Key, Xml)
            Return New Licenser(ActManager.ProductID, Key)
        Finally
            File.Delete(Key)
        End Try
    End Function

    ''' <summary>
    ''' Builds a key file with fixed name1 and name2, a given name3 and a given regkey. PluginTests
    ''' reuses it to place a key in the plug-in folder.
    ''' </summary>
    Friend Shared Function KeyFile(ByVal Name3 As String, ByVal RegKey As String) As String
        Return "<license><name1>Muster GmbH</name1><name2>Bonn</name2><name3>" & Name3 & "</name3><regkey>" & RegKey & "</regkey></license>"
    End Function

    <Fact>
    Public Sub MissingBrokenOrForeignKeys_AreNotLicensed()
        ' A path the tests never create.
        Assert.False(New Licenser(ActManager.ProductID, Path.Combine(Path.GetTempPath, "none.key")).Licensed)
        ' XML cut off in the middle.
        Assert.False(Load("<license><name1>Muster").Licensed)
        ' The root tags are renamed to "licence", so an otherwise well-formed key is not found.
        Assert.False(Load(KeyFile("", "ABCD-0C02-625A-4E84").Replace("license>", "licence>")).Licensed)
        ' This key differs from the one in the next test in a single group. It still unpacks, but
        ' to product ID 13, and it is not licensed.
        Dim Foreign As Licenser = Load(KeyFile("", "ABCD-0D02-625A-4E84"))
        Assert.False(Foreign.Licensed)
        Assert.Equal(13, Foreign.KeyData.ProductID)
    End Sub

    <Fact>
    Public Sub KeyData_IsUnpackedFromRegKey()
        Dim L As Licenser = Load(KeyFile("", "ABCD-0C02-625A-4E84"))
        Assert.Equal({12, 1, 56250, 20, 100}, {L.KeyData.ProductID, L.KeyData.Licenses, L.KeyData.Serial, L.KeyData.VersionMajor, L.KeyData.VersionMinor})
        Assert.Equal("Muster GmbH", L.KeyData.Name1)
        Assert.False(L.Licensed)
    End Sub

    <Fact>
    Public Sub FullDemo_IsTrialLimited_AndOverTheDayAfter()
        ' name3 carries the trial end date in dd.MM.yyyy. A date of today is still not over; a
        ' date of yesterday is.
        Dim Today As Licenser = Load(KeyFile("Full Demo until : " & Now.ToString("dd.MM.yyyy"), "ABCD-0C02-625A-4E84"))
        Dim Yesterday As Licenser = Load(KeyFile("Full Demo until : " & Now.AddDays(-1).ToString("dd.MM.yyyy"), "ABCD-0C02-625A-4E84"))
        Assert.True(Today.IsTrialLimited)
        Assert.False(Today.IsTrialOver)
        Assert.True(Yesterday.IsTrialOver)
        Assert.Equal("Full Demo until : " & Now.ToString("dd.MM.yyyy"), Today.KeyData.OrgName3)
        ' With no date text in name3, the key is not trial-limited.
        Assert.False(Load(KeyFile("", "ABCD-0C02-625A-4E84")).IsTrialLimited)
    End Sub

End Class
