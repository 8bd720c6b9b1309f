' Stand-in for the host's SDK (Act.UI): the host program can't be had here. This is a plain main
' window with the host's six toolbars, its logon, logoff and view events, its framework, its
' current lookups and its version, so that the plug-in's code can run.

Namespace Act

    Public Enum Language
        German = 0
    End Enum

End Namespace

Namespace Act.UI

    ''' <summary>What the host calls on each plug-in it loads.</summary>
    Public Interface IPlugin
        Sub OnLoad(ByVal actApp As ActApplication)
        Sub OnUnLoad()
    End Interface

    Public Class ActApplication
        Inherits Form

        Public Event AfterLogon As EventHandler
        Public Event BeforeLogoff As EventHandler
        Public Event CurrentViewChanged As EventHandler

        Public ReadOnly ActFramework As New Act.Framework.ActFramework
        Public ReadOnly Version As Version
        Public CurrentContactList As New Act.Framework.Contacts.ContactList
        ''' <summary>Nothing where no company or group lookup is current.</summary>
        Public CurrentCompanyList As Act.Framework.Companies.CompanyList
        Public CurrentGroupList As Act.Framework.Groups.GroupList
        ''' <summary>The toolbars by name: ContactDetailToolBar, ContactListToolBar, CompanyDetailToolBar and so on.</summary>
        Public ReadOnly ToolBars As New Dictionary(Of String, ToolStrip)

        Private ReadOnly Records As New ListBox With {.Dock = DockStyle.Fill}

        Public Sub New(ByVal Version As Version)
            Me.Version = Version
            Text = "Host " & Version.ToString
            Size = New Size(900, 600)
            Controls.Add(Records)
            For Each Entity As String In {"Group", "Company", "Contact"}
                For Each View As String In {"List", "Detail"}
                    Dim Bar As New ToolStrip With {.Dock = DockStyle.Top}
                    Bar.Items.Add(Entity & " " & View.ToLower & ":")
                    ToolBars.Add(Entity & View & "ToolBar", Bar)
                    Controls.Add(Bar)
                Next
            Next
        End Sub

        Public Sub Logon()
            RaiseEvent AfterLogon(Me, EventArgs.Empty)
        End Sub

        Public Sub Logoff()
            RaiseEvent BeforeLogoff(Me, EventArgs.Empty)
        End Sub

        Public Sub ChangeView()
            RaiseEvent CurrentViewChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ShowRecords()
        End Sub

        ''' <summary>A modal dialog disables the window while it is open.</summary>
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            If Enabled Then ShowRecords()
        End Sub

        ''' <summary>
        ''' Lists the current lookups' records with their access, record manager and accessors, as
        ''' the host's own list does: at the start and again when a dialog has closed.
        ''' </summary>
        Private Sub ShowRecords()
            Records.Items.Clear()
            Dim Lookups As IEnumerable() = {CurrentContactList,
                If(CurrentCompanyList, ActFramework.Companies.GetCompanies(Nothing)),
                If(CurrentGroupList, ActFramework.Groups.GetGroups(Nothing))}
            For Each Lookup As IEnumerable In Lookups
                For Each Record As Object In Lookup
                    Records.Items.Add(Record.ToString)
                Next
            Next
        End Sub

    End Class

End Namespace
