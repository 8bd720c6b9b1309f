Imports Act.Framework.Contacts
Imports Act.Framework.MutableEntities
Imports Act.Framework.Teams
Imports Act.Framework.Users

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A host stand-in filled as a test needs it, with the plug-in loaded, logged on and its buttons
''' shown, as the host does it.
''' </summary>
Friend Class TestHost
    Implements IDisposable

    Public ReadOnly App As ActApplication
    Public ReadOnly Plugin As New Plugin
    Public ReadOnly Admin As New User("Administrator"), Anna As New User("Anna Berg"), Tom As New User("Tom Kern")
    Public ReadOnly Admins As New Team("Administrators"), Sales As New Team("Sales")
    ''' <summary>The captions of the message boxes that Click closed, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The dialog that the last Click opened.</summary>
    Public Dialog As formMain

    Public Sub New(Optional ByVal Version As Integer = 20, Optional ByVal Contacts As Integer = 0)
        App = New ActApplication(New Version(Version, 0))
        App.ActFramework.Users.Users.AddRange({Admin, Anna, Tom})
        App.ActFramework.Users.Administrator = Admin
        App.ActFramework.Teams.Teams.AddRange({Admins, Sales})
        App.ActFramework.Teams.Administrator = Admins
        For i As Integer = 1 To Contacts
            App.CurrentContactList.Add(New Contact("Contact " & i))
        Next
        Plugin.OnLoad(App)
        App.Show()
        App.Logon()
        App.ChangeView()
    End Sub

    Public Function Accessor(ByVal User As User) As Accessor
        Return New Accessor(User.ID, User.DisplayName)
    End Function

    Public Function Accessor(ByVal Team As Team) As Accessor
        Return New Accessor(Team.ID, Team.Name)
    End Function

    ''' <summary>
    ''' Clicks the plug-in's button on that toolbar. Once the dialog is open, Work runs on it and
    ''' the dialog is closed; every message box is closed as it shows.
    ''' </summary>
    Public Sub Click(ByVal ToolBar As String, ByVal ID As String, Optional ByVal Work As Action(Of formMain) = Nothing)
        Dim Watch As New Timer With {.Interval = 50}
        Dialog = Nothing
        AddHandler Watch.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
                                       If TypeOf F Is formMain Then
                                           If Dialog Is Nothing Then
                                               ' Runs after this tick, so that the timer goes on closing message boxes meanwhile.
                                               Dialog = F
                                               F.BeginInvoke(Sub()
                                                                 If Work IsNot Nothing Then Work(Dialog)
                                                                 Dialog.Close()
                                                             End Sub)
                                           End If
                                       ElseIf F IsNot App Then
                                           Messages.Add(F.Text)
                                           F.Close()
                                       End If
                                   Next
                               End Sub
        Watch.Start()
        App.ToolBars(ToolBar).Items(ID).PerformClick()
        Watch.Stop()
    End Sub

    ''' <summary>Ticks these users and teams, picks the manager and clicks Limit (or Remove).</summary>
    Public Sub Run(ByVal ToolBar As String, ByVal ID As String, ByVal Ticked As String(), Optional ByVal Manager As User = Nothing,
                   Optional ByVal AddToExisting As Boolean = False, Optional ByVal Clear As Boolean = False)
        Click(ToolBar, ID, Sub(F)
                               Dim Grid = CType(F.Controls("Grid"), Janus.Windows.GridEX.GridEX)
                               For Each Row As DataGridViewRow In Grid.Rows
                                   Row.Cells(0).Value = Ticked.Contains(Row.Cells(2).Value.ToString)
                               Next
                               Dim Combo = CType(F.Controls("comboManager"), ComboBox)
                               If Manager IsNot Nothing Then Combo.SelectedIndex = Combo.FindStringExact(Manager.DisplayName)
                               CType(F.Controls("chkAdd"), CheckBox).Checked = AddToExisting
                               CType(F.Controls(If(Clear, "cmdClear", "cmdStart")), Button).PerformClick()
                           End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        App.Logoff()
        Plugin.OnUnLoad()
        App.Dispose()
    End Sub
End Class
