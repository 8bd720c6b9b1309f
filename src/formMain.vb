' Lets the user tick users and teams in a grid and apply them as access limitations to each record
' in the current contact, company or group lookup, and optionally set a new record manager on
' those records. The constructor receives the ActManager and the lookup kind, localizes the
' captions and marks the title as licensed or demo. Load then builds and fills the grid and the
' manager combo. Both buttons resolve the chosen manager into NM and dispatch by source to
' StartContact, StartCompany or StartGroup, passing whether to clear instead of set. The three
' Start methods build an accessor array from the admin team, the admin user and the checked rows,
' then walk the lookup, update the progress bar and stop after 15 records when unlicensed,
' reporting per-record failures without ending the run.
#Region " Imports "

Imports Act
Imports Act.Framework
Imports Act.Shared
Imports Act.UI
Imports Janus.Windows.GridEX

#End Region

Public Class formMain

#Region " Initialize and Fields "
    ''' <summary>
    ''' Set only by the second constructor; Load, FillGrid and the Start methods all read language,
    ''' license, framework and current lookups through it.
    ''' </summary>
    Private AM As ActManager

    ''' <summary>
    ''' Backing table for Grid, recreated by InitGrid; FillGrid and the Start methods address its
    ''' four columns by position, so the column order must stay fixed.
    ''' </summary>
    Private DT As DataTable

    ''' <summary>
    ''' The untyped For Each loops in FillGrid bind to this field and to Team as their loop
    ''' variables, so after a fill they hold the last user and team listed.
    ''' </summary>
    Private User As Act.Framework.Users.User
    Private Team As Act.Framework.Teams.Team
    Private Accessor As Act.Framework.MutableEntities.Accessor

    ''' <summary>
    ''' Lookup kind chosen by the caller; it picks the caption words in the constructor and the
    ''' Start method both buttons call.
    ''' </summary>
    Private SRC As AccessorManager.Source

    ''' <summary>
    ''' Type label written into the Typ column for user rows and compared against in the Start
    ''' methods; it is localized, so both sides must read this same field or user rows stop
    ''' matching.
    ''' </summary>
    Private UN As String

    ''' <summary>
    ''' Record manager to apply, reset on each button click; Nothing leaves every record's manager
    ''' unchanged.
    ''' </summary>
    Private NM As Act.Framework.Users.User

    ''' <summary>
    ''' Designer constructor; AM and SRC stay unset, so Load would fail without the other
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal ActManager As ActManager, ByVal Source As AccessorManager.Source)
        MyBase.New()
        InitializeComponent()

        AM = ActManager

        SRC = Source

        UN = "Benutzer"

        ' Non-German installs get English captions; in both branches the "#" placeholder in the
        ' two button captions is then replaced with the lookup kind.
        If AM.GetLanguage <> Act.Language.German Then
            UN = "User"
            Me.Text = "Select users and teams"
            chkAdd.Text = "Add new limitations to the existing ones"
            cmdStart.Text = "Limit current # lookup with selected criteria"
            cmdClear.Text = "Remove limitations in current # lookup"
            Label1.Text = "User records cannot be limited and will be ignored."
            lblManager.Text = "Set new recordmanager :"
            If SRC = AccessorManager.Source.Company Then
                Label1.Visible = False
                ' Label1 is hidden for companies and groups because the user-record note applies
                ' only to contacts, and the form shrinks by its height.
                Me.Height -= Label1.Height
                cmdClear.Text = cmdClear.Text.Replace("#", "companies")
                cmdStart.Text = cmdStart.Text.Replace("#", "companies")
            ElseIf SRC = AccessorManager.Source.Contact Then
                cmdClear.Text = cmdClear.Text.Replace("#", "contact")
                cmdStart.Text = cmdStart.Text.Replace("#", "contact")
            ElseIf SRC = AccessorManager.Source.Group Then
                Label1.Visible = False
                Me.Height -= Label1.Height
                cmdClear.Text = cmdClear.Text.Replace("#", "groups")
                cmdStart.Text = cmdStart.Text.Replace("#", "groups")
            End If

        Else
            If SRC = AccessorManager.Source.Company Then
                Label1.Visible = False
                Me.Height -= Label1.Height
                cmdClear.Text = cmdClear.Text.Replace("#", "Firmen")
                cmdStart.Text = cmdStart.Text.Replace("#", "Firmen")
            ElseIf SRC = AccessorManager.Source.Contact Then
                cmdClear.Text = cmdClear.Text.Replace("#", "Kontakt")
                cmdStart.Text = cmdStart.Text.Replace("#", "Kontakt")
            ElseIf SRC = AccessorManager.Source.Group Then
                Label1.Visible = False
                Me.Height -= Label1.Height
                cmdClear.Text = cmdClear.Text.Replace("#", "Gruppen")
                cmdStart.Text = cmdStart.Text.Replace("#", "Gruppen")
            End If
        End If

        ' Licensed copies show the key holder's name in brackets, others " (DEMO)", appended to
        ' the localized title.
        If AM.gLicenser.Licensed Then
            Me.Text &= " [" & AM.gLicenser.KeyData.Name1 & "]"
        Else
            Me.Text &= " (DEMO)"
        End If
    End Sub

    ''' <summary>
    ''' Builds the grid's schema from DT; must run before FillGrid, which only clears and adds rows.
    ''' </summary>
    Private Sub InitGrid()

        DT = New DataTable

        DT.Columns.Add("Checkbox", GetType(Boolean))
        DT.Columns.Add("Typ", GetType(String))
        DT.Columns.Add("Name", GetType(String))
        DT.Columns.Add("Value", GetType(Object))

        Grid.DataSource = DT
        Grid.DataMember = DT.TableName
        Grid.RetrieveStructure()
        ' Column 0 becomes the row selector, and its checkboxes are what GetCheckedRows returns in
        ' the Start methods; Typ and Value are hidden but still read there by cell index.
        Grid.RootTable.Columns(0).ActAsSelector = True
        Grid.GroupByBoxVisible = False
        Grid.RootTable.Columns(1).Visible = False
        Grid.RootTable.Columns(3).Visible = False
        Grid.RootTable.Columns(2).EditType = EditType.NoEdit
        Grid.ColumnAutoResize = True

        Grid.RootTable.Columns(0).Width = 15
        Grid.RootTable.Columns(2).Width = 85

    End Sub

#End Region

#Region " Frame Events "

    Private Sub formMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Grid schema first, then rows, then the manager combo and grouping.
        InitGrid()
        FillGrid()

        For Each U As Act.Framework.Users.User In AM.AppFramework.Users.Users
            ' Each entry shows the display name and carries the user ID as its value, which the
            ' buttons hand to GetUser.
            comboManager.Items.Add(U.DisplayName, U.ID)
        Next
        comboManager.Sorted = True

        ' Grouping by Typ ascending puts user rows and team rows under separate headers.
        Grid.RootTable.Groups.Add(New Janus.Windows.GridEX.GridEXGroup(Grid.RootTable.Columns("Typ"), Janus.Windows.GridEX.SortOrder.Ascending))

    End Sub

#End Region

#Region " Main Code "

    Private Sub FillGrid()
        Dim NewRow As DataRow

        ' Clearing first lets FillGrid be called again without duplicating rows.
        DT.Clear()

        For Each User In AM.AppFramework.Users.Users
            NewRow = DT.NewRow
            NewRow(0) = False
            NewRow(1) = UN
            ' User rows put the User object itself into Name, team rows the team's name; Value
            ' holds the object in both cases so the Start methods can cast it back.
            NewRow(2) = User
            NewRow(3) = User

            DT.Rows.Add(NewRow)
        Next

        For Each Team In AM.AppFramework.Teams.Teams
            NewRow = DT.NewRow
            NewRow(0) = False
            NewRow(1) = "Team"
            NewRow(2) = Team.Name
            NewRow(3) = Team

            DT.Rows.Add(NewRow)
        Next
    End Sub

#End Region

#Region " Start "

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        ' The demo notice only informs; the run still proceeds and the 15-record cap is enforced
        ' inside the Start loops.
        If Not AM.gLicenser.Licensed Then
            If AM.GetLanguage = Act.Language.German Then
                MsgBox("In der Demo Version werden max. 15 Datensätze bearbeitet.", MsgBoxStyle.Information, Me.Text)
            Else
                MsgBox("The demo version only processes 15 records.", MsgBoxStyle.Information, Me.Text)
            End If
        End If

        NM = Nothing
        ' NM is set only when the combo shows text and has a selected value; otherwise record
        ' managers are left alone.
        If Not comboManager.Text.Trim = "" Then
            If Not comboManager.SelectedValue Is Nothing Then NM = AM.AppFramework.Users.GetUser(comboManager.SelectedValue)
        End If

        If SRC = AccessorManager.Source.Contact Then

            StartContact(False)

        ElseIf SRC = AccessorManager.Source.Company Then

            StartCompany(False)

        ElseIf SRC = AccessorManager.Source.Group Then

            StartGroup(False)

        End If
    End Sub

#End Region

#Region " ClearMode "

    ''' <summary>
    ''' Same preparation as cmdStart_Click, but passes True so the Start methods write the
    ''' parameterless GetAccessors list instead of the selection.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        If Not AM.gLicenser.Licensed Then
            If AM.GetLanguage = Act.Language.German Then
                MsgBox("In der Demo Version werden max. 15 Datensätze bearbeitet.", MsgBoxStyle.Information, Me.Text)
            Else
                MsgBox("The demo version only processes 15 records.", MsgBoxStyle.Information, Me.Text)
            End If
        End If

        NM = Nothing
        If Not comboManager.Text.Trim = "" Then
            If Not comboManager.SelectedValue Is Nothing Then NM = AM.AppFramework.Users.GetUser(comboManager.SelectedValue)
        End If

        If SRC = AccessorManager.Source.Contact Then
            StartContact(True)

        ElseIf SRC = AccessorManager.Source.Company Then
            StartCompany(True)

        ElseIf SRC = AccessorManager.Source.Group Then
            StartGroup(True)

        End If
    End Sub

#End Region

#Region " Main Code "

    ''' <summary>
    ''' Applies the selection to the current contact list: every contact may get the new record
    ''' manager, but only public person contacts get accessors written.
    ''' </summary>
    Public Sub StartContact(ByVal ClearMode As Boolean)
        Dim CL As Act.Framework.Contacts.ContactList
        Dim CO As Act.Framework.Contacts.Contact
        Dim A As Act.Framework.MutableEntities.Accessor, As1 As Act.Framework.MutableEntities.Accessor()
        Dim AL As New ArrayList
        Dim AT As New ArrayList
        Dim Ids(0) As Guid

        Me.Cursor = Cursors.WaitCursor

        Try
            CL = AM.AppState.CurrentContactList

            ProgBar.Minimum = 0
            ProgBar.Value = 0
            ' Maximum equals the record count so each visited contact advances the bar by one.
            ProgBar.Maximum = CL.Count

            If ClearMode = False Then
                ' The admin team accessor is always first; the admin user is added only when not
                ' already equal to it, so it never appears twice.
                AL.Add(AM.AppFramework.Contacts.GetAccessorAdminTeam)
                If Not AL.Contains(AM.AppFramework.Contacts.GetAccessorAdminUser) Then AL.Add(AM.AppFramework.Contacts.GetAccessorAdminUser)

                Dim R As Janus.Windows.GridEX.GridEXRow

                For Each R In Grid.GetCheckedRows

                    Try
                        ' The hidden Typ text decides the cast; Ids is a one-element array reused
                        ' per row, and GetAccessors(Ids)(0) takes the single accessor returned.
                        If R.Cells(1).Text = UN Then
                            Ids(0) = CType(R.Cells(3).Value, Act.Framework.Users.User).ID
                        End If

                        If R.Cells(1).Text = "Team" Then
                            Ids(0) = CType(R.Cells(3).Value, Act.Framework.Teams.Team).ID
                        End If

                        A = AM.AppFramework.Contacts.GetAccessors(Ids)(0)

                        ' Duplicates are dropped, and any row whose cast or lookup throws is
                        ' skipped silently by the empty Catch.
                        If Not AL.Contains(A) Then AL.Add(A)
                    Catch : End Try

                Next

                ' Example: admin team, admin user and two checked users give a four-entry As1,
                ' used for every contact unless chkAdd rebuilds it.
                ReDim As1(AL.Count - 1)
                Dim i As Integer
                For i = 0 To AL.Count - 1
                    As1(i) = AL(i)
                Next
            End If

            Dim L As Integer = CL.Count

            For P As Integer = 0 To CL.Count - 1
                CO = CL(P)
                ProgBar.Value += 1
                ' Value is raised before this test, so the 16th contact exits the loop: unlicensed
                ' runs change at most 15 records.
                If ProgBar.Value > 15 And AM.gLicenser.Licensed = False Then
                    Exit For
                End If

                ' L / 100 is a Double, so Mod works in floating point: with 250 records the step
                ' is 2.5 and the screen refreshes at 5, 10, 15 and so on; below 100 records, say
                ' 50, the step 0.5 divides every whole value and it refreshes on each record.
                If ProgBar.Value Mod (L / 100) = 0 Then
                    Try
                        ProgBar.Refresh()
                        Me.Refresh()
                        Windows.Forms.Application.DoEvents()
                    Catch : End Try
                End If

                ' The manager is set and saved before accessors; a failure is reported and the
                ' loop moves on to the access step.
                If Not NM Is Nothing Then
                    Try
                        CO.SetRecordManager(NM)
                        CO.Update()
                    Catch ex As Exception
                        MsgBox("Fehler : " & CO.FullName & " -> " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
                    End Try
                End If

                ' Company contacts and non-public contacts only get the record-manager change
                ' above.
                If CO.ContactType = Act.Framework.Contacts.ContactType.Person And CO.AccessType = Act.Framework.MutableEntities.AccessType.Public Then
                    Try

                        If ClearMode = False Then
                            ' Add mode merges per contact: copy AL, then append the contact's
                            ' current accessors not yet present. Example: AL {admin team, admin
                            ' user, X} with existing {Y, X} gives {admin team, admin user, X, Y}.
                            ' Without chkAdd, the shared As1 replaces the existing accessors.
                            If chkAdd.Checked = True Then

                                AT = New ArrayList
                                For Each A1 As Object In AL
                                    AT.Add(A1)
                                Next

                                For Each A1 As Act.Framework.MutableEntities.Accessor In AM.AppFramework.Contacts.GetContactAccessors(CO)
                                    If Not AT.Contains(A1) Then AT.Add(A1)
                                Next
                                ReDim As1(AT.Count - 1)
                                Dim i As Integer
                                For i = 0 To AT.Count - 1
                                    As1(i) = AT(i)
                                Next
                            End If

                            AM.AppFramework.Contacts.SetContactAccessors(CO, As1)
                        Else
                            ' AL and As1 are never built in clear mode, so only this parameterless
                            ' call supplies the list.
                            AM.AppFramework.Contacts.SetContactAccessors(CO, AM.AppFramework.Contacts.GetAccessors)
                        End If

                    Catch ex As Exception
                        MsgBox("Fehler : " & CO.FullName & " -> " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
                    End Try
                End If

            Next

            ' The bar is forced full even when the demo cap ended the loop early.
            ProgBar.Value = ProgBar.Maximum
            ProgBar.Refresh()
            Me.Refresh()
            Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            ' Whatever ends the run is reported, the cursor is reset and the completion box below
            ' still appears.
            Me.Cursor = Cursors.Default
            MsgBox("### " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
        End Try

        Me.Cursor = Cursors.Default

        ' The completion box appears even after the outer Catch has reported an error.
        If AM.GetLanguage = Language.German Then
            MsgBox("Fertig.", MsgBoxStyle.Information, "Zugangsverwalter")
        Else
            MsgBox("Ready.", MsgBoxStyle.Information, "Accessor Manager")
        End If

    End Sub

    ''' <summary>
    ''' Same flow as StartContact for companies, with three differences: a missing current list
    ''' falls back to GetCompanies(Nothing), the loop runs For Each, and only the access type is
    ''' checked.
    ''' </summary>
    Public Sub StartCompany(ByVal ClearMode As Boolean)
        Dim CL As Act.Framework.Companies.CompanyList
        Dim CO As Act.Framework.Companies.Company
        Dim A As Act.Framework.MutableEntities.Accessor, As1 As Act.Framework.MutableEntities.Accessor()
        Dim AL As New ArrayList
        Dim AT As New ArrayList
        Dim Ids(0) As Guid

        Me.Cursor = Cursors.WaitCursor

        Try

            ' F is typed Object, so the accessor calls on it are late-bound and resolved at run
            ' time; a call that fails there is caught by the nearest Try.
            Dim F As Object = AM.AppFramework.Companies

            CL = AM.AppState.CurrentCompanyList

            ' Without a current company lookup the run covers the list returned by
            ' GetCompanies(Nothing).
            If CL Is Nothing Then
                CL = AM.AppFramework.Companies.GetCompanies(Nothing)
            End If

            ProgBar.Minimum = 0
            ProgBar.Value = 0
            ProgBar.Maximum = CL.Count


            If ClearMode = False Then
                AL.Add(F.GetAccessorAdminTeam)
                If Not AL.Contains(F.GetAccessorAdminUser) Then AL.Add(F.GetAccessorAdminUser)

                Dim R As Janus.Windows.GridEX.GridEXRow

                For Each R In Grid.GetCheckedRows

                    Try
                        If R.Cells(1).Text = UN Then
                            Ids(0) = CType(R.Cells(3).Value, Act.Framework.Users.User).ID
                        End If

                        If R.Cells(1).Text = "Team" Then
                            Ids(0) = CType(R.Cells(3).Value, Act.Framework.Teams.Team).ID
                        End If

                        A = F.GetAccessors(Ids)(0)

                        If Not AL.Contains(A) Then AL.Add(A)
                    Catch : End Try

                Next

                ReDim As1(AL.Count - 1)
                Dim i As Integer
                For i = 0 To AL.Count - 1
                    As1(i) = AL(i)
                Next
            End If

            Dim L As Integer = CL.Count

            For Each CO In CL
                ProgBar.Value += 1
                If ProgBar.Value > 15 And AM.gLicenser.Licensed = False Then
                    Exit For
                End If

                If ProgBar.Value Mod (L / 100) = 0 Then
                    Try
                        ProgBar.Refresh()
                        Me.Refresh()
                        Windows.Forms.Application.DoEvents()
                    Catch : End Try
                End If

                If Not NM Is Nothing Then
                    Try
                        CO.SetRecordManager(NM)
                        CO.Update()
                    Catch ex As Exception
                        MsgBox("Fehler : " & CO.Name & " -> " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
                    End Try
                End If

                ' This Try wraps the whole access step per company, so one failing record is
                ' reported and the loop continues.
                Try

                    If CO.AccessType = Act.Framework.MutableEntities.AccessType.Public Then
                        If ClearMode = False Then
                            If chkAdd.Checked = True Then

                                AT = New ArrayList
                                For Each A1 As Object In AL
                                    AT.Add(A1)
                                Next

                                For Each A1 As Act.Framework.MutableEntities.Accessor In F.GetAccessors(CO)
                                    If Not AT.Contains(A1) Then AT.Add(A1)
                                Next
                                ReDim As1(AT.Count - 1)
                                Dim i As Integer
                                For i = 0 To AT.Count - 1
                                    As1(i) = AT(i)
                                Next
                            End If

                            F.SetAccessors(CO, As1)
                        Else
                            ' Clear mode passes the parameterless GetAccessors result, as in
                            ' StartContact.
                            F.SetAccessors(CO, F.GetAccessors)
                        End If
                    End If

                Catch ex As Exception
                    MsgBox("Fehler : " & CO.Name & " -> " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
                End Try

            Next

            ProgBar.Value = ProgBar.Maximum
            ProgBar.Refresh()
            Me.Refresh()
            Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            ' Any error outside the per-record Try blocks ends the loop here; the cursor is reset
            ' and the completion box still follows.
            Me.Cursor = Cursors.Default
            MsgBox("### " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
        End Try

        Me.Cursor = Cursors.Default

        If AM.GetLanguage = Language.German Then
            MsgBox("Fertig.", MsgBoxStyle.Information, "Zugangsverwalter")
        Else
            MsgBox("Ready.", MsgBoxStyle.Information, "Accessor Manager")
        End If
    End Sub

    ''' <summary>
    ''' Group version of StartCompany, falling back to GetGroups(Nothing) when no group lookup is
    ''' current.
    ''' </summary>
    Public Sub StartGroup(ByVal ClearMode As Boolean)
        Dim CL As Act.Framework.Groups.GroupList
        Dim CO As Act.Framework.Groups.Group
        Dim A As Act.Framework.MutableEntities.Accessor, As1 As Act.Framework.MutableEntities.Accessor()
        Dim AL As New ArrayList
        Dim AT As New ArrayList
        Dim Ids(0) As Guid

        Me.Cursor = Cursors.WaitCursor

        Try

            Dim F As Object = AM.AppFramework.Groups

            CL = AM.AppState.CurrentGroupList

            If CL Is Nothing Then
                CL = AM.AppFramework.Groups.GetGroups(Nothing)
            End If

            ProgBar.Minimum = 0
            ProgBar.Value = 0
            ProgBar.Maximum = CL.Count


            If ClearMode = False Then
                AL.Add(F.GetAccessorAdminTeam)
                If Not AL.Contains(F.GetAccessorAdminUser) Then AL.Add(F.GetAccessorAdminUser)

                Dim R As Janus.Windows.GridEX.GridEXRow

                For Each R In Grid.GetCheckedRows

                    Try
                        If R.Cells(1).Text = UN Then
                            Ids(0) = CType(R.Cells(3).Value, Act.Framework.Users.User).ID
                        End If

                        If R.Cells(1).Text = "Team" Then
                            Ids(0) = CType(R.Cells(3).Value, Act.Framework.Teams.Team).ID
                        End If

                        A = F.GetAccessors(Ids)(0)

                        If Not AL.Contains(A) Then AL.Add(A)
                    Catch : End Try

                Next

                ReDim As1(AL.Count - 1)
                Dim i As Integer
                For i = 0 To AL.Count - 1
                    As1(i) = AL(i)
                Next
            End If

            Dim L As Integer = CL.Count

            For Each CO In CL
                ProgBar.Value += 1
                If ProgBar.Value > 15 And AM.gLicenser.Licensed = False Then
                    Exit For
                End If

                ' Unlike the other two methods, this refresh has no Try of its own, so an error
                ' here leaves the loop and goes to the outer Catch.
                If ProgBar.Value Mod (L / 100) = 0 Then
                    ProgBar.Refresh()
                    Me.Refresh()
                    Windows.Forms.Application.DoEvents()
                End If

                If Not NM Is Nothing Then
                    Try
                        CO.SetRecordManager(NM)
                        CO.Update()
                    Catch ex As Exception
                        MsgBox("Fehler : " & CO.Name & " -> " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
                    End Try
                End If

                Try

                    ' Only public groups get accessors written; others only get the record-manager
                    ' change.
                    If CO.AccessType = Act.Framework.MutableEntities.AccessType.Public Then
                        If ClearMode = False Then
                            If chkAdd.Checked = True Then

                                AT = New ArrayList
                                For Each A1 As Object In AL
                                    AT.Add(A1)
                                Next

                                For Each A1 As Act.Framework.MutableEntities.Accessor In F.GetAccessors(CO)
                                    If Not AT.Contains(A1) Then AT.Add(A1)
                                Next
                                ReDim As1(AT.Count - 1)
                                Dim i As Integer
                                For i = 0 To AT.Count - 1
                                    As1(i) = AT(i)
                                Next
                            End If

                            F.SetAccessors(CO, As1)
                        Else
                            F.SetAccessors(CO, F.GetAccessors)
                        End If
                    End If


                Catch ex As Exception
                    MsgBox("Fehler : " & CO.Name & " -> " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
                End Try

            Next

            ' The bar is forced full before the cursor reset and the completion message.
            ProgBar.Value = ProgBar.Maximum
            ProgBar.Refresh()
            Me.Refresh()
            Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("### " & ex.Message, MsgBoxStyle.Exclamation, "Accessor Manager")
        End Try

        Me.Cursor = Cursors.Default

        If AM.GetLanguage = Language.German Then
            MsgBox("Fertig.", MsgBoxStyle.Information, "Zugangsverwalter")
        Else
            MsgBox("Ready.", MsgBoxStyle.Information, "Accessor Manager")
        End If
    End Sub

#End Region

End Class
