Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.MutableEntities
Imports Act.Framework.Teams
Imports Act.Framework.Users

''' <summary>
''' Plays the host's part on its stand-in (stubs/Act): fills it with users, teams and records,
''' loads the plug-in, logs on and shows the host window until it is closed.
''' </summary>
Module Program

    Sub Main()
        Dim App As New Act.UI.ActApplication(New Version(20, 0))
        Dim Framework As Act.Framework.ActFramework = App.ActFramework

        Framework.Users.Administrator = New User("Administrator")
        Framework.Users.Users.AddRange({Framework.Users.Administrator, New User("Anna Berg"), New User("Tom Kern")})
        Framework.Teams.Administrator = New Team("Administrators")
        Framework.Teams.Teams.AddRange({Framework.Teams.Administrator, New Team("Sales"), New Team("Support")})

        App.CurrentContactList.AddRange({New Contact("Eva Lang"), New Contact("Jan Roth"), New Contact("Mia Vogt"),
            New Contact("Paul Weber") With {.AccessType = AccessType.Private}, New Contact("Anna Berg", ContactType.User)})
        Framework.Companies.Items.AddRange({New Company("Lang & Roth"), New Company("Vogt AG"),
            New Company("Weber GmbH") With {.AccessType = AccessType.Private}})
        Framework.Groups.Items.AddRange({New Group("Customers"), New Group("Suppliers")})

        Dim Plugin As New AccessorManager.Plugin
        Plugin.OnLoad(App)
        App.Logon()
        App.ChangeView()
        Application.Run(App)
        App.Logoff()
        Plugin.OnUnLoad()
    End Sub

End Module
