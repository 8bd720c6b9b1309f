' Stand-in for the host's SDK (Act.Framework): the host's database can't be had here. Users, teams
' and records live in memory; the example host and the tests fill them.

Imports Act.Framework.MutableEntities

Namespace Act.Framework

    Public Class ActFramework
        Public ReadOnly Users As New Global.Act.Framework.Users.UserManager
        Public ReadOnly Teams As New Global.Act.Framework.Teams.TeamManager
        Public ReadOnly Contacts As Global.Act.Framework.Contacts.ContactManager
        Public ReadOnly Companies As Global.Act.Framework.Companies.CompanyManager
        Public ReadOnly Groups As Global.Act.Framework.Groups.GroupManager
        Public ReadOnly Opportunities As New Global.Act.Framework.Opportunities.OpportunityManager
        Public ReadOnly Products As New Global.Act.Framework.Opportunities.ProductManager

        Public Sub New()
            Contacts = New Global.Act.Framework.Contacts.ContactManager(Me)
            Companies = New Global.Act.Framework.Companies.CompanyManager(Me)
            Groups = New Global.Act.Framework.Groups.GroupManager(Me)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.Users

    Public Class User
        Public ReadOnly ID As Guid = Guid.NewGuid
        Public ReadOnly DisplayName As String

        Public Sub New(ByVal DisplayName As String)
            Me.DisplayName = DisplayName
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function
    End Class

    Public Class UserManager
        Public ReadOnly Users As New List(Of User)
        ''' <summary>The host's administrator user, one of Users.</summary>
        Public Administrator As User

        Public Function GetUser(ByVal ID As Guid) As User
            Return Users.Find(Function(U) U.ID = ID)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Teams

    Public Class Team
        Public ReadOnly ID As Guid = Guid.NewGuid
        Public ReadOnly Name As String

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
    End Class

    Public Class TeamManager
        Public ReadOnly Teams As New List(Of Team)
        ''' <summary>The host's administrator team, one of Teams.</summary>
        Public Administrator As Team
    End Class

End Namespace

Namespace Act.Framework.MutableEntities

    Public Enum AccessType
        [Public]
        [Private]
    End Enum

    ''' <summary>A user or team that may access a record. The same user or team gives equal accessors.</summary>
    Public Class Accessor
        Public ReadOnly ID As Guid
        Public ReadOnly Name As String

        Public Sub New(ByVal ID As Guid, ByVal Name As String)
            Me.ID = ID
            Me.Name = Name
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is Accessor AndAlso CType(obj, Accessor).ID = ID
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return ID.GetHashCode
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>A record: its fields by "TABLE.COLUMN", its access, accessors and record manager.</summary>
    Public MustInherit Class MutableEntity
        Public Name As String
        Public AccessType As AccessType = AccessType.Public
        ''' <summary>Empty while nobody limits the record.</summary>
        Public Accessors As Accessor() = {}
        Public RecordManager As Global.Act.Framework.Users.User
        Public ReadOnly Fields As New Dictionary(Of String, Object)
        Private NewRecordManager As Global.Act.Framework.Users.User

        Public Sub SetRecordManager(ByVal User As Global.Act.Framework.Users.User)
            NewRecordManager = User
        End Sub

        ''' <summary>Keeps the changes made since the last Update.</summary>
        Public Sub Update()
            ' Only the record manager is held back until Update here; field, access and accessor
            ' changes take effect as soon as they are set. The host's own Update writes all of a
            ' record's pending changes to its database.
            If NewRecordManager IsNot Nothing Then RecordManager = NewRecordManager
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("{0} {1} ({2}), manager: {3}, accessors: {4}", Me.GetType.Name, Name, AccessType, RecordManager, String.Join(", ", CType(Accessors, Object())))
        End Function
    End Class

    ''' <summary>What the contact, company and group managers share: who may access their records.</summary>
    Public Class MutableEntityManager
        Protected ReadOnly Framework As ActFramework

        Public Sub New(ByVal Framework As ActFramework)
            Me.Framework = Framework
        End Sub

        Public Function GetAccessorAdminTeam() As Accessor
            Return New Accessor(Framework.Teams.Administrator.ID, Framework.Teams.Administrator.Name)
        End Function

        Public Function GetAccessorAdminUser() As Accessor
            Return New Accessor(Framework.Users.Administrator.ID, Framework.Users.Administrator.DisplayName)
        End Function

        ''' <summary>The accessors of the users and teams with these IDs.</summary>
        Public Function GetAccessors(ByVal IDs() As Guid) As Accessor()
            Return Array.FindAll(GetAccessors(), Function(A) Array.IndexOf(IDs, A.ID) >= 0)
        End Function

        ''' <summary>Every user's and team's accessor.</summary>
        Public Function GetAccessors() As Accessor()
            Dim All As New List(Of Accessor)
            For Each U As Global.Act.Framework.Users.User In Framework.Users.Users
                All.Add(New Accessor(U.ID, U.DisplayName))
            Next
            For Each T As Global.Act.Framework.Teams.Team In Framework.Teams.Teams
                All.Add(New Accessor(T.ID, T.Name))
            Next
            Return All.ToArray
        End Function

        Public Function GetAccessors(ByVal Record As MutableEntity) As Accessor()
            Return CType(Record.Accessors.Clone, Accessor())
        End Function

        Public Sub SetAccessors(ByVal Record As MutableEntity, ByVal Accessors() As Accessor)
            Record.Accessors = CType(Accessors.Clone, Accessor())
        End Sub
    End Class

    Public Class MutableEntityFieldDescriptor
        Inherits Global.Act.Framework.ComponentModel.DBFieldDescriptor

        Public Sub New(ByVal RealName As String)
            MyBase.New(RealName)
        End Sub
    End Class

End Namespace

Namespace Act.Framework.ComponentModel

    ''' <summary>Reads one field of a record. A field that the record doesn't hold throws.</summary>
    Public Class DBFieldDescriptor
        Inherits System.ComponentModel.PropertyDescriptor

        Public ReadOnly TableName As String
        Public ReadOnly ColumnName As String

        Public Sub New(ByVal RealName As String)
            MyBase.New(RealName, Nothing)
            Dim Dot As Integer = RealName.LastIndexOf(".")
            TableName = RealName.Substring(0, Math.Max(Dot, 0))
            ColumnName = RealName.Substring(Dot + 1)
        End Sub

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return CType(component, MutableEntity).Fields(Name)
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            CType(component, MutableEntity).Fields(Name) = value
        End Sub

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return GetType(MutableEntity)
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return GetType(Object)
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return False
        End Function
    End Class

End Namespace

Namespace Act.Framework.Contacts

    Public Enum ContactType
        Person
        ''' <summary>A user's own record.</summary>
        User
    End Enum

    Public Class Contact
        Inherits MutableEntity
        Public ContactType As ContactType

        Public Sub New(ByVal FullName As String, Optional ByVal ContactType As ContactType = ContactType.Person)
            Name = FullName
            Me.ContactType = ContactType
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class ContactList
        Inherits List(Of Contact)
    End Class

    Public Class ContactManager
        Inherits MutableEntityManager

        Public Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework)
        End Sub

        Public Function GetContactAccessors(ByVal Contact As Contact) As Accessor()
            Return GetAccessors(Contact)
        End Function

        Public Sub SetContactAccessors(ByVal Contact As Contact, ByVal Accessors() As Accessor)
            SetAccessors(Contact, Accessors)
        End Sub

        Public Function GetContactFieldDescriptor(ByVal RealName As String, ByVal WithTable As Boolean) As MutableEntityFieldDescriptor
            Return New MutableEntityFieldDescriptor(RealName)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Companies

    Public Class Company
        Inherits MutableEntity

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
    End Class

    Public Class CompanyList
        Inherits List(Of Company)
    End Class

    Public Class CompanyManager
        Inherits MutableEntityManager
        Public ReadOnly Items As New CompanyList

        Public Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework)
        End Sub

        ''' <summary>Every company; the stand-in takes no sort criteria.</summary>
        Public Function GetCompanies(ByVal SortCriteria As Object) As CompanyList
            Dim All As New CompanyList
            All.AddRange(Items)
            Return All
        End Function

        Public Function GetCompanyFieldDescriptor(ByVal RealName As String, ByVal WithTable As Boolean) As MutableEntityFieldDescriptor
            Return New MutableEntityFieldDescriptor(RealName)
        End Function
    End Class

End Namespace

Namespace Act.Framework.Groups

    Public Class Group
        Inherits MutableEntity

        Public Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub
    End Class

    Public Class GroupList
        Inherits List(Of Group)
    End Class

    Public Class GroupManager
        Inherits MutableEntityManager
        Public ReadOnly Items As New GroupList

        Public Sub New(ByVal Framework As ActFramework)
            MyBase.New(Framework)
        End Sub

        ''' <summary>Every group; the stand-in takes no sort criteria.</summary>
        Public Function GetGroups(ByVal SortCriteria As Object) As GroupList
            Dim All As New GroupList
            All.AddRange(Items)
            Return All
        End Function
    End Class

End Namespace

Namespace Act.Framework.Opportunities

    ''' <summary>Holds its fields by column name, as the opportunity manager's descriptors name them.</summary>
    Public Class Opportunity
        Inherits MutableEntity
    End Class

    Public Class Product
        Inherits MutableEntity
    End Class

    Public Class OpportunityManager
        Public Function GetFieldDescriptor(ByVal Name As String) As System.ComponentModel.PropertyDescriptor
            Return New MutableEntityFieldDescriptor(Name)
        End Function
    End Class

    Public Class ProductManager
        ''' <summary>The opportunity products' fields, as "TABLE.COLUMN".</summary>
        Public ReadOnly Fields As New List(Of String)

        Public Function GetOpportunityProductFieldDescriptors() As Global.Act.Framework.ComponentModel.DBFieldDescriptor()
            Return Fields.ConvertAll(Function(F) New Global.Act.Framework.ComponentModel.DBFieldDescriptor(F)).ToArray
        End Function
    End Class

End Namespace
