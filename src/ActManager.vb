Imports Act.UI

''' <summary>
''' Sits between the plug-in and the host: the host's framework, lookups, toolbars and version, the
''' UI language, the config and the licence.
''' </summary>
Public Class ActManager

    ''' <summary>The product id that this plug-in's licence keys carry.</summary>
    Public Const ProductID As Integer = 12
    ''' <summary>The key file lies beside the INI file that Config reads. Without it the plug-in runs in demo mode.</summary>
    Public Const KeyFileName As String = "AccessorManager.key"

    Public Delegate Sub ButtonHandler(ByVal Text As String)

    Private App As ActApplication

    Public Config As Config
    Public gLicenser As Licenser
    Public QuoteNo As String

    Public Sub New(ByVal actApp As ActApplication)
        App = actApp
        Config = New Config(Me)
        gLicenser = New Licenser(ProductID, Application.StartupPath & "\PlugIns\" & KeyFileName)
    End Sub

    Public ReadOnly Property AppFramework() As Act.Framework.ActFramework
        Get
            Return App.ActFramework
        End Get
    End Property

    ''' <summary>The host's current contact, company and group lookups.</summary>
    Public ReadOnly Property AppState() As ActApplication
        Get
            Return App
        End Get
    End Property

    ''' <summary>The host's major version, as the host reports it.</summary>
    Public ReadOnly Property ActVersion() As Integer
        Get
            Return App.Version.Major
        End Get
    End Property

    ''' <summary>The UI language; any language but these four counts as US.</summary>
    Public Function GetLanguage() As enumActVersion
        Select Case Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
            Case "de"
                Return enumActVersion.German
            Case "nl"
                Return enumActVersion.Dutch
            Case "fr"
                Return enumActVersion.French
            Case "es"
                Return enumActVersion.Spanish
            Case Else
                Return enumActVersion.US
        End Select
    End Function

    ''' <summary>The host's toolbar of that name.</summary>
    Default Public ReadOnly Property Item(ByVal Name As enumNames) As ToolStrip
        Get
            Return App.ToolBars(Name.ToString)
        End Get
    End Property

    Public Function ButtonExists(ByVal ToolBar As ToolStrip, ByVal ID As String) As Boolean
        Return ToolBar.Items.ContainsKey(ID)
    End Function

    ''' <summary>A click on the button calls Handler with the button's caption.</summary>
    Public Sub AddButton(ByVal ToolBar As ToolStrip, ByVal ID As String, ByVal Caption As String, ByVal ToolTip As String, ByVal Icon As Icon, ByVal Handler As ButtonHandler)
        Dim Button As New ToolStripButton(Caption, Icon.ToBitmap, Sub() Handler(Caption), ID)
        Button.ToolTipText = ToolTip
        ToolBar.Items.Add(Button)
    End Sub

    Public Sub RemoveButton(ByVal ToolBar As ToolStrip, ByVal ID As String)
        ToolBar.Items.RemoveByKey(ID)
    End Sub

    ''' <summary>The icon embedded in this assembly under that file name.</summary>
    Public Function GetIconFromRessource(ByVal Name As String) As Icon
        Return New Icon(GetType(ActManager).Assembly.GetManifestResourceStream(Name))
    End Function

    ''' <summary>Default where Value is Nothing or DBNull, else Value.</summary>
    Public Function nz(ByVal Value As Object, ByVal [Default] As Object) As Object
        If Value Is Nothing OrElse IsDBNull(Value) Then Return [Default]
        Return Value
    End Function

End Class
