Imports Act.UI

''' <summary>
''' Plugin class for the Act host. OnLoad wires it to the application. Logon reads the config and
''' checks the license key. View changes put toolbar buttons in place, and each button opens
''' formMain for contacts, companies or groups. Logoff takes the buttons away again.
''' </summary>
Public Class Plugin
    Implements IPlugin

    ''' <summary>
    ''' Declaring this field WithEvents is what lets the Handles clauses below receive AfterLogon,
    ''' BeforeLogoff and CurrentViewChanged from whatever application instance it holds.
    ''' </summary>
    Private WithEvents _App As ActApplication
    ''' <summary>
    ''' Every handler and button click uses AM without a null check, so OnLoad must run before any
    ''' of them.
    ''' </summary>
    Public AM As ActManager

    'Eigentliche Funktion
    Public Sub OnLoad(ByVal actApp As Act.UI.ActApplication) Implements IPlugin.OnLoad
        ' Assigning the WithEvents field attaches the Handles-marked event handlers to this
        ' application instance.
        _App = actApp
        ' The manager is built from the same application that raises the events. All later
        ' handlers share this one instance.
        AM = New ActManager(actApp)
    End Sub

    ''' <summary>
    ''' Nothing is released here. The toolbar buttons are removed in _App_BeforeLogoff instead.
    ''' </summary>
    Public Sub OnUnLoad() Implements IPlugin.OnUnLoad

    End Sub

    ''' <summary>
    ''' Shows the version warning when the AfterLogon check flagged the key, then opens the dialog
    ''' for contacts.
    ''' </summary>
    Public Sub ButtonClick(ByVal Text As String)
        ' Only _App_AfterLogon sets KeyNotValid. The message box only warns: after it closes, the
        ' dialog below still opens.
        If AM.gLicenser.KeyNotValid Then
            Dim errortext As String
            ' Any language other than German gets the English text.
            If AM.GetLanguage = enumActVersion.German Then
                errortext = "Ihre # Lizenz ist für diese Act Version nicht gültig. Bitte aktualisieren Sie Ihre Lizenz bei Ihrem Händler."
            Else
                errortext = "Your # license is not valid for this Act version. Please upgrade your license by your local dealer."
            End If
            ' In both languages the # placeholder is replaced with the product name before the
            ' text is shown.
            MsgBox(errortext.Replace("#", "AccessorManager"), MsgBoxStyle.Exclamation, "AccessorManager")
        End If
        ' Source.Contact selects the record type formMain works on. The Text argument is not used.
        Dim AModal As New formMain(AM, Source.Contact)
        ' ShowDialog blocks until the form closes and makes the active form its owner. A form
        ' shown this way is not disposed on close, which is why Dispose follows.
        AModal.ShowDialog(Form.ActiveForm)
        AModal.Dispose()
    End Sub

    ''' <summary>
    ''' Same warning-then-dialog flow as ButtonClick. Both company toolbar buttons are bound to it.
    ''' </summary>
    Public Sub ButtonCompanyClick(ByVal Text As String)
        If AM.gLicenser.KeyNotValid Then
            Dim errortext As String
            If AM.GetLanguage = enumActVersion.German Then
                errortext = "Ihre # Lizenz ist für diese Act Version nicht gültig. Bitte aktualisieren Sie Ihre Lizenz bei Ihrem Händler."
            Else
                errortext = "Your # license is not valid for this Act version. Please upgrade your license by your local dealer."
            End If
            MsgBox(errortext.Replace("#", "AccessorManager"), MsgBoxStyle.Exclamation, "AccessorManager")
        End If
        ' Source.Company opens the dialog for companies instead of contacts.
        Dim Modal As New formMain(AM, Source.Company)
        Modal.ShowDialog(Form.ActiveForm)
        Modal.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow again, used by both group toolbar buttons.
    ''' </summary>
    Public Sub ButtonGroupClick(ByVal Text As String)
        If AM.gLicenser.KeyNotValid Then
            Dim errortext As String
            If AM.GetLanguage = enumActVersion.German Then
                errortext = "Ihre # Lizenz ist für diese Act Version nicht gültig. Bitte aktualisieren Sie Ihre Lizenz bei Ihrem Händler."
            Else
                errortext = "Your # license is not valid for this Act version. Please upgrade your license by your local dealer."
            End If
            MsgBox(errortext.Replace("#", "AccessorManager"), MsgBoxStyle.Exclamation, "AccessorManager")
        End If
        ' Source.Group opens the dialog for groups.
        Dim Modal As New formMain(AM, Source.Group)
        Modal.ShowDialog(Form.ActiveForm)
        Modal.Dispose()
    End Sub

    ''' <summary>
    ''' The config is read before the version check, on every logon.
    ''' </summary>
    Private Sub _App_AfterLogon(ByVal sender As Object, ByVal e As System.EventArgs) Handles _App.AfterLogon
        ' Because this runs first, the config is loaded even when the check below then marks the
        ' key invalid.
        AM.Config.ReadConfig()

        ' And binds tighter than Or here. The key is rejected when it is older than Act and below
        ' 11, below 15 for Act 15+, below 19 for Act 19+, or below 20 for Act 21+. A key of
        ' version 20 therefore covers 21 and later.
        If AM.ActVersion >= 11 AndAlso AM.gLicenser.Licensed AndAlso (AM.gLicenser.KeyData.VersionMajor < AM.ActVersion And AM.gLicenser.KeyData.VersionMajor < 11 Or _
                                                                        AM.ActVersion >= 15 And AM.gLicenser.KeyData.VersionMajor < 15 Or _
                                                                        AM.ActVersion >= 19 And AM.gLicenser.KeyData.VersionMajor < 19 Or _
                                                                        AM.ActVersion >= 21 And AM.gLicenser.KeyData.VersionMajor < 20) Then
            ' Only a key that is licensed at logon gets marked invalid. Button clicks then show
            ' the warning.
            AM.gLicenser.Licensed = False
            ' Example: Act 19 with key 15 matches the third term and is rejected. Act 14 with key
            ' 11 matches no term and stays licensed. Act versions below 11 skip the check
            ' entirely. Both flags change together, so Licensed and KeyNotValid stay opposite
            ' after a rejection.
            AM.gLicenser.KeyNotValid = True
        End If
    End Sub

    ''' <summary>
    ''' All six IDs are removed whatever the language or version. This includes the company and
    ''' group IDs, which are added only from version 9 on.
    ''' </summary>
    Private Sub _App_BeforeLogoff(ByVal sender As Object, ByVal e As System.EventArgs) Handles _App.BeforeLogoff
        ' These IDs must match the ones used when adding buttons in _App_CurrentViewChanged.
        AM.RemoveButton(AM(enumNames.ContactDetailToolBar), "AccessorManager")  'Aus Toolbar entfernen
        AM.RemoveButton(AM(enumNames.CompanyDetailToolBar), "AccessorManager_Company")  'Aus Toolbar entfernen
        AM.RemoveButton(AM(enumNames.GroupDetailToolBar), "AccessorManager_Group")  'Aus Toolbar entfernen
        ' The list-view IDs carry a "List" suffix so they differ from the detail-view IDs on their
        ' own toolbars.
        AM.RemoveButton(AM(enumNames.ContactListToolBar), "AccessorManager_ContactList")  'Aus Toolbar entfernen
        AM.RemoveButton(AM(enumNames.CompanyListToolBar), "AccessorManager_CompanyList")  'Aus Toolbar entfernen
        AM.RemoveButton(AM(enumNames.GroupListToolBar), "AccessorManager_GroupList")  'Aus Toolbar entfernen
    End Sub

    ''' <summary>
    ''' Forces every button to be added on the first view change, whatever ButtonExists reports.
    ''' </summary>
    Dim FirstTime As Boolean = True
    ''' <summary>
    ''' Runs on every view change. Outside the first call, a button is added only when ButtonExists
    ''' reports it missing, so switching views does not stack duplicates. The IDs and handlers are
    ''' the same in both language branches, so the removal at logoff matches either one.
    ''' </summary>
    Private Sub _App_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _App.CurrentViewChanged
        ' The empty Catch swallows every exception. A failure in one AddButton therefore skips the
        ' remaining buttons for this view change and leaves FirstTime True.
        Try
            ' German gets German labels, and every other language falls through to English.
            If AM.GetLanguage = enumActVersion.German Then
                ' Or, unlike OrElse, does not short-circuit. ButtonExists is called even when
                ' FirstTime is already True, and its result is then ignored.
                If Not AM.ButtonExists(AM(enumNames.ContactDetailToolBar), "AccessorManager") Or FirstTime Then
                    AM.AddButton(AM(enumNames.ContactDetailToolBar), "AccessorManager", "Zugangsverwalter Kontakt", "Zugangsverwalter Kontakt", _
                                 AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonClick)        'Detailansicht Kontakte
                End If
                ' The contact list button uses the same click handler and icon as the detail
                ' button but has its own ID.
                If Not AM.ButtonExists(AM(enumNames.ContactListToolBar), "AccessorManager_ContactList") Or FirstTime Then
                    AM.AddButton(AM(enumNames.ContactListToolBar), "AccessorManager_ContactList", "Zugangsverwalter Kontakt", "Zugangsverwalter Kontakt", _
                                 AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonClick)        'Listenansicht Kontakte
                End If
                ' Company and group buttons are added only from version 9 on.
                If AM.ActVersion >= 9 Then
                    ' Both company buttons call ButtonCompanyClick, and both group buttons below
                    ' call ButtonGroupClick.
                    If Not AM.ButtonExists(AM(enumNames.CompanyDetailToolBar), "AccessorManager_Company") Or FirstTime Then
                        AM.AddButton(AM(enumNames.CompanyDetailToolBar), "AccessorManager_Company", "Zugangsverwalter Firma", "Zugangsverwalter Firma", _
                                     AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonCompanyClick)        'Detailansicht Firma
                    End If
                    If Not AM.ButtonExists(AM(enumNames.CompanyListToolBar), "AccessorManager_CompanyList") Or FirstTime Then
                        AM.AddButton(AM(enumNames.CompanyListToolBar), "AccessorManager_CompanyList", "Zugangsverwalter Firma", "Zugangsverwalter Firma", _
                                     AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonCompanyClick)        'Listenansicht Firma
                    End If
                    If Not AM.ButtonExists(AM(enumNames.GroupDetailToolBar), "AccessorManager_Group") Or FirstTime Then
                        ' The same German label is passed twice, as for every button in this
                        ' branch.
                        AM.AddButton(AM(enumNames.GroupDetailToolBar), "AccessorManager_Group", "Zugangsverwalter Gruppe", "Zugangsverwalter Gruppe", AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonGroupClick)        'Detailansicht Gruppen
                    End If
                    If Not AM.ButtonExists(AM(enumNames.GroupListToolBar), "AccessorManager_GroupList") Or FirstTime Then
                        AM.AddButton(AM(enumNames.GroupListToolBar), "AccessorManager_GroupList", "Zugangsverwalter Gruppe", "Zugangsverwalter Gruppe", AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonGroupClick)      'Listenansicht Gruppen
                    End If
                End If
            Else
                ' The English branch mirrors the German one. It uses the same IDs, icon and
                ' handlers, and only the two text arguments differ.
                If Not AM.ButtonExists(AM(enumNames.ContactDetailToolBar), "AccessorManager") Or FirstTime Then
                    AM.AddButton(AM(enumNames.ContactDetailToolBar), "AccessorManager", "Accessormanager contact", "Accessormanager contact", _
                                 AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonClick)        'Detailansicht Kontakte
                End If
                If Not AM.ButtonExists(AM(enumNames.ContactListToolBar), "AccessorManager_ContactList") Or FirstTime Then
                    AM.AddButton(AM(enumNames.ContactListToolBar), "AccessorManager_ContactList", "Accessormanager contact", "Accessormanager contact", _
                                 AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonClick)        'Listenansicht Kontakte
                End If
                ' Same version 9 gate as in the German branch, so on older versions only the two
                ' contact buttons appear.
                If AM.ActVersion >= 9 Then
                    If Not AM.ButtonExists(AM(enumNames.CompanyDetailToolBar), "AccessorManager_Company") Or FirstTime Then
                        AM.AddButton(AM(enumNames.CompanyDetailToolBar), "AccessorManager_Company", "Accessormanager company", "Accessormanager company", _
                                     AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonCompanyClick)        'Detailansicht Firma
                    End If
                    If Not AM.ButtonExists(AM(enumNames.CompanyListToolBar), "AccessorManager_CompanyList") Or FirstTime Then
                        AM.AddButton(AM(enumNames.CompanyListToolBar), "AccessorManager_CompanyList", "Accessormanager company", "Accessormanager company", _
                                     AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonCompanyClick)        'Listenansicht Firma
                    End If
                    If Not AM.ButtonExists(AM(enumNames.GroupDetailToolBar), "AccessorManager_Group") Or FirstTime Then
                        ' Group buttons exist only in this version 9 block, matching the company
                        ' buttons above.
                        AM.AddButton(AM(enumNames.GroupDetailToolBar), "AccessorManager_Group", "Accessormanager group", "Accessormanager group", AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonGroupClick)        'Detailansicht Gruppen
                    End If
                    If Not AM.ButtonExists(AM(enumNames.GroupListToolBar), "AccessorManager_GroupList") Or FirstTime Then
                        AM.AddButton(AM(enumNames.GroupListToolBar), "AccessorManager_GroupList", "Accessormanager group", "Accessormanager group", AM.GetIconFromRessource("AccessorManager.ico"), AddressOf ButtonGroupClick)      'Listenansicht Gruppen
                    End If
                End If
            End If

            ' Stays True if anything above throws, so the next view change adds all buttons again.
            FirstTime = False
        Catch ex As Exception

        End Try
    End Sub

End Class
