Imports System.Globalization
Imports System.Threading
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities

''' <summary>formMain's jobs, opened from the plug-in's toolbar buttons as the host does it.</summary>
Public Class FormMainTests

    ''' <summary>
    ''' The toolbars the tests click, by name: the plug-in's button on the contact detail, company
    ''' list or group detail bar opens formMain for contacts, companies or groups.
    ''' </summary>
    Private Const Contact As String = "ContactDetailToolBar", Company As String = "CompanyListToolBar", Group As String = "GroupDetailToolBar"

    <Fact>
    Public Sub Limit_GivesPublicPersonsTheAdminsAndTheTicked_AndSkipsUserAndPrivateRecords()
        ' The host makes two plain contacts. A user contact and a private contact are then added,
        ' so the limit meets both kinds and must leave their accessors alone.
        Using H As New TestHost(Contacts:=2)
            Dim Own As New Contact("Anna Berg", ContactType.User), Hidden As New Contact("Secret") With {.AccessType = AccessType.Private}
            Hidden.Accessors = {H.Accessor(H.Tom)}
            H.App.CurrentContactList.AddRange({Own, Hidden})

            ' The expected list holds the administrators team and the administrator user first,
            ' then what was ticked. It is not in the order of the ticked names: Sales comes before
            ' Anna.
            H.Run(Contact, "AccessorManager", {"Anna Berg", "Sales"})

            Dim Expected = {H.Accessor(H.Admins), H.Accessor(H.Admin), H.Accessor(H.Sales), H.Accessor(H.Anna)}
            Assert.Equal(Expected, H.App.CurrentContactList(0).Accessors)
            Assert.Equal(Expected, H.App.CurrentContactList(1).Accessors)
            ' A contact of the user type is not limited, so its list stays empty.
            Assert.Empty(Own.Accessors)
            ' The private contact keeps the one accessor it had before the run.
            Assert.Equal({H.Accessor(H.Tom)}, Hidden.Accessors)
            ' No manager was picked in the combo, so RecordManager is not set.
            Assert.Null(H.App.CurrentContactList(0).RecordManager)
        End Using
    End Sub

    <Fact>
    Public Sub Limit_WithAddTicked_KeepsEachRecordsOwnAccessors()
        Using H As New TestHost(Contacts:=2)
            ' Only the first contact has an accessor of its own before the run.
            H.App.CurrentContactList(0).Accessors = {H.Accessor(H.Tom)}

            H.Run(Contact, "AccessorManager", {"Sales"}, AddToExisting:=True)

            ' With chkAdd ticked, Tom is kept after the new list rather than replaced. The second
            ' contact had none, so it gets just the new list.
            Assert.Equal({H.Accessor(H.Admins), H.Accessor(H.Admin), H.Accessor(H.Sales), H.Accessor(H.Tom)}, H.App.CurrentContactList(0).Accessors)
            Assert.Equal({H.Accessor(H.Admins), H.Accessor(H.Admin), H.Accessor(H.Sales)}, H.App.CurrentContactList(1).Accessors)
        End Using
    End Sub

    <Fact>
    Public Sub LimitCompanies_WithoutCurrentLookup_CoversAllPublicCompanies()
        Using H As New TestHost
            Dim Open As New Company("Vogt AG"), Closed As New Company("Weber GmbH") With {.AccessType = AccessType.Private}
            H.App.ActFramework.Companies.Items.AddRange({Open, Closed})

            ' Nothing sets a current company lookup, so the button works on every company the
            ' framework holds. The private company is skipped and stays empty.
            H.Run(Company, "AccessorManager_CompanyList", {"Tom Kern"}, AddToExisting:=True)

            Assert.Equal({H.Accessor(H.Admins), H.Accessor(H.Admin), H.Accessor(H.Tom)}, Open.Accessors)
            Assert.Empty(Closed.Accessors)
        End Using
    End Sub

    <Fact>
    Public Sub LimitGroups_CoversTheCurrentLookupOnly()
        Using H As New TestHost
            Dim Current As New Group("Customers"), Other As New Group("Suppliers")
            H.App.ActFramework.Groups.Items.AddRange({Current, Other})
            ' Only Customers is in the current group lookup, so Suppliers must stay untouched.
            H.App.CurrentGroupList = New GroupList From {Current}

            H.Run(Group, "AccessorManager_Group", {"Sales"})

            Assert.Equal({H.Accessor(H.Admins), H.Accessor(H.Admin), H.Accessor(H.Sales)}, Current.Accessors)
            Assert.Empty(Other.Accessors)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveLimitations_GivesEveryUserAndTeam()
        Using H As New TestHost(Contacts:=1)
            Dim Limited As New Company("Vogt AG") With {.Accessors = {H.Accessor(H.Admin)}}
            H.App.ActFramework.Companies.Items.Add(Limited)
            H.App.CurrentContactList(0).Accessors = {H.Accessor(H.Admin)}
            ' Read before the runs: every user and team the host knows, three users and two teams,
            ' hence the five checked below.
            Dim Everyone = H.App.ActFramework.Contacts.GetAccessors()

            ' With Clear the ticks do not matter: Sales is ticked here, yet the contact gets the
            ' full list. The company run clears with nothing ticked.
            H.Run(Contact, "AccessorManager", {"Sales"}, Clear:=True)
            H.Run(Company, "AccessorManager_CompanyList", {}, Clear:=True)

            Assert.Equal(5, Everyone.Length)
            Assert.Equal(Everyone, H.App.CurrentContactList(0).Accessors)
            Assert.Equal(Everyone, Limited.Accessors)
        End Using
    End Sub

    <Fact>
    Public Sub RecordManager_IsSetOnEveryVisitedRecord_UserAndPrivateToo()
        Using H As New TestHost(Contacts:=1)
            H.App.CurrentContactList.AddRange({New Contact("Anna Berg", ContactType.User), New Contact("Secret") With {.AccessType = AccessType.Private}})

            ' Nothing is ticked, and Tom is picked as manager by his display name.
            H.Run(Contact, "AccessorManager", {}, Manager:=H.Tom)

            ' Every contact gets Tom as its record manager, including the user and private ones
            ' that the accessor limit skips.
            Assert.All(H.App.CurrentContactList, Sub(C) Assert.Same(H.Tom, C.RecordManager))
        End Using
    End Sub

    <Fact>
    Public Sub DemoMode_ShowsTheNotice_AndStopsAfter15Records()
        ' Twenty contacts, more than the demo cap, and this test writes no key file.
        Using H As New TestHost(Contacts:=20)
            H.Run(Contact, "AccessorManager", {}, Manager:=H.Anna)

            Assert.EndsWith("(DEMO)", H.Dialog.Text)
            ' The messages are first a box captioned like the dialog, then one captioned "Accessor
            ' Manager".
            Assert.Equal({H.Dialog.Text, "Accessor Manager"}, H.Messages)
            ' Both counts stop at 15, so the cap ends the whole visit, accessors and manager
            ' alike.
            Assert.Equal(15, H.App.CurrentContactList.Where(Function(C) C.Accessors.Length > 0).Count)
            Assert.Equal(15, H.App.CurrentContactList.Where(Function(C) C.RecordManager Is H.Anna).Count)
        End Using
    End Sub

    <Fact>
    Public Sub Texts_FollowTheLanguageAndTheSource()
        ' The UI culture is saved, so that Finally restores it even when an assert fails. Later
        ' tests depend on the culture for their captions.
        Dim Culture As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Dim NoteShown As Boolean, StartText As String = Nothing, ClearText As String = Nothing
        ' The dialog is disposed once it closes, so its buttons are read while it is open.
        Dim Note As Action(Of formMain) = Sub(F)
                                              ' Label1 shows only in contact mode, as the asserts
                                              ' below expect.
                                              NoteShown = F.Controls("Label1").Visible
                                              StartText = F.Controls("cmdStart").Text
                                              ClearText = F.Controls("cmdClear").Text
                                          End Sub
        Try
            Using H As New TestHost
                H.Click(Contact, "AccessorManager", Note)
                ' The height in contact mode is the baseline for the other modes.
                Dim Height As Integer = H.Dialog.Height
                Assert.Equal("Limit current contact lookup with selected criteria", StartText)
                Assert.True(NoteShown)

                H.Click(Group, "AccessorManager_Group", Note)
                Assert.Equal("Remove limitations in current groups lookup", ClearText)
                Assert.False(NoteShown)
                ' In group mode the dialog is 16 pixels shorter than in contact mode.
                Assert.Equal(Height - 16, H.Dialog.Height)

                ' The culture is set before the click, so the dialog takes its German texts when
                ' it opens.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
                H.Click(Company, "AccessorManager_CompanyList", Note)
                ' The German caption still carries the demo suffix.
                Assert.Equal("Benutzer und Teams auswählen (DEMO)", H.Dialog.Text)
                Assert.Equal("Einschränkungen der aktuellen Suche komplett aufheben", ClearText)
                Assert.Equal(Height - 16, H.Dialog.Height)
            End Using
        Finally
            Thread.CurrentThread.CurrentUICulture = Culture
        End Try
    End Sub

End Class
