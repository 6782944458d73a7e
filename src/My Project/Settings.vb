Namespace My

    ''' <summary>
    ''' The user's settings, kept between runs and saved when the main window closes.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One shared instance is built when the class is first used and wrapped by Synchronized,
        ''' so every reader and writer across threads goes through this single thread-safe object
        ''' rather than separate copies.
        ''' </summary>
        Public Shared ReadOnly Property [Default] As MySettings = CType(Synchronized(New MySettings), MySettings)

        ''' <summary>
        ''' A user-scoped setting is stored per user and can be written at run time. The default
        ''' string is used only until a value has been stored, and is converted to the property's
        ''' type on first read.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property MainWindow_Max As Boolean
            Get
                ' The indexer returns an Object looked up by the exact setting name, so the key
                ' string must match the property name; CType then unboxes it to Boolean.
                Return CType(Me("MainWindow_Max"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                ' Assigning through the indexer changes the in-memory value only; nothing reaches
                ' disk until Save is called on this instance.
                Me("MainWindow_Max") = value
            End Set
        End Property

        ''' <summary>
        ''' The default string is parsed with the Point converter, so "100,100" yields X = 100 and Y
        ''' = 100.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("100,100")>
        Public Property MainWindow_Loc As Global.System.Windows.Point
            Get
                ' Unboxes the stored Point; the key string must stay identical to the name used in
                ' the setter and the attribute-bound property.
                Return CType(Me("MainWindow_Loc"), Global.System.Windows.Point)
            End Get
            Set(ByVal value As Global.System.Windows.Point)
                Me("MainWindow_Loc") = value
            End Set
        End Property

        ''' <summary>
        ''' Parsed the same way as the location, so "800,600" gives Width = 800 and Height = 600.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("800,600")>
        Public Property MainWindow_Size As Global.System.Windows.Size
            Get
                Return CType(Me("MainWindow_Size"), Global.System.Windows.Size)
            End Get
            Set(ByVal value As Global.System.Windows.Size)
                Me("MainWindow_Size") = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other Options flags, this starts False and stays False until code sets and
        ''' saves it.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property Options_IsRibbonBelow As Boolean
            Get
                Return CType(Me("Options_IsRibbonBelow"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Options_IsRibbonBelow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property Options_HideRibbonbar As Boolean
            Get
                Return CType(Me("Options_HideRibbonbar"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Options_HideRibbonbar") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property Options_IsGlassOn As Boolean
            Get
                Return CType(Me("Options_IsGlassOn"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Options_IsGlassOn") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property Options_SpellCheck As Boolean
            Get
                Return CType(Me("Options_SpellCheck"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Options_SpellCheck") = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as a plain integer with default 0; the code here places no range on it, so any
        ''' Integer round-trips.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("0")>
        Public Property Options_Tabs_SizeMode As Integer
            Get
                Return CType(Me("Options_Tabs_SizeMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Options_Tabs_SizeMode") = value
            End Set
        End Property

        ''' <summary>
        ''' Integer setting with default 0; no other values are defined or checked here.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("0")>
        Public Property Options_TTSV As Integer
            Get
                Return CType(Me("Options_TTSV"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Options_TTSV") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("0")>
        Public Property Options_Theme As Integer
            Get
                Return CType(Me("Options_Theme"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Options_Theme") = value
            End Set
        End Property

        ''' <summary>
        ''' Integer setting with default 0; the values it may take are not limited here.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("0")>
        Public Property Options_StartupMode As Integer
            Get
                Return CType(Me("Options_StartupMode"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Options_StartupMode") = value
            End Set
        End Property

        ''' <summary>
        ''' The default is a serialized empty string array, so on first run the getter yields an
        ''' empty StringCollection rather than Nothing, and callers can iterate or add to it at
        ''' once.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("<?xml version=""1.0"" encoding=""utf-16""?><ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" />")>
        Public Property Options_RecentFiles As Global.System.Collections.Specialized.StringCollection
            Get
                ' Returns the collection object held by the settings store; a cast failure would
                ' only occur if the stored value were not a StringCollection.
                Return CType(Me("Options_RecentFiles"), Global.System.Collections.Specialized.StringCollection)
            End Get
            Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
                Me("Options_RecentFiles") = value
            End Set
        End Property

        ''' <summary>
        ''' The quick-access toolbar flags default to True, unlike the Options flags, so these
        ''' buttons show until the user turns them off.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property QAToolbar_New As Boolean
            Get
                Return CType(Me("QAToolbar_New"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("QAToolbar_New") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property QAToolbar_Open As Boolean
            Get
                Return CType(Me("QAToolbar_Open"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("QAToolbar_Open") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property QAToolbar_Save As Boolean
            Get
                Return CType(Me("QAToolbar_Save"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("QAToolbar_Save") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("True")>
        Public Property QAToolbar_Print As Boolean
            Get
                Return CType(Me("QAToolbar_Print"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("QAToolbar_Print") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without naming MySettingsProperty.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' Read-only: callers cannot swap in another instance, only change values on the shared
        ''' one.
        ''' </summary>
        Friend ReadOnly Property Settings As MySettings
            Get
                ' Every call returns the same Default instance, so changes made anywhere are seen
                ' everywhere and a single Save persists them all.
                Return MySettings.Default
            End Get
        End Property
    End Module

End Namespace
