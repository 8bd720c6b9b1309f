''' <summary>
''' Enumerations for record sources, language versions, named views and toolbars, and path kinds,
''' each with explicit zero-based values so stored integers map back to fixed members.
''' </summary>
Public Enum Source
    Contact = 0
    Company = 1
    Group = 2
    History = 3
    Opportunity = 4
    Product = 5
    Unknown = 6
End Enum

Public Enum enumActVersion
    German = 0
    US = 1
    Dutch = 2
    French = 3
    Spanish = 4
End Enum

Public Enum enumNames
    ContactDetailView = 0
    ContactDetailToolBar = 1
    ContactListView = 2
    ContactListToolBar = 3
    GroupDetailView = 4
    GroupDetailToolBar = 5
    GroupListView = 6
    GroupListToolBar = 7
    CompanyDetailView = 8
    CompanyDetailToolBar = 9
    CompanyListView = 10
    CompanyListToolBar = 11
    OpportunityListView = 12
    OpportunityView = 13
    TaskView = 14
    CalendarView = 15
End Enum


Public Enum enumPath
    Attachments = 0
    Backup = 1
    Layouts = 2
    Queries = 3
    Reports = 4
    Templates = 5
    PAD = 6
End Enum
