' Exposes typed, per-user application settings through one shared, thread-synchronized instance.
' Each property reads and writes the ApplicationSettingsBase indexer using a key equal to its own
' name, then casts the stored object to the declared type, so each key must match a declared
' setting. Defaults come from the DefaultSettingValue attributes, and changes persist only after
' Save is called on the base class.
Option Strict On
Option Explicit On


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    ''' <summary>
    ''' Synchronized serializes access from several threads; the CType is needed because
    ''' Synchronized returns the base SettingsBase type.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
    
    ''' <summary>
    ''' Every caller shares this one instance, so a change made through it is visible everywhere,
    ''' even before it is saved.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property SerialNumber() As String
        Get
            ' The empty-string default means a new user gets an empty string here rather than
            ' Nothing.
            Return CType(Me("SerialNumber"),String)
        End Get
        Set
            Me("SerialNumber") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property IsFirstRun() As Boolean
        Get
            ' Defaults to True for a new user; the cast unboxes the stored Boolean.
            Return CType(Me("IsFirstRun"),Boolean)
        End Get
        Set
            Me("IsFirstRun") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Property RecentDocuments() As Global.System.Collections.Specialized.StringCollection
        Get
            ' Having no default value attribute, this can return Nothing until a collection is
            ' assigned, so callers must create one before adding entries.
            Return CType(Me("RecentDocuments"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("RecentDocuments") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property FootfallUsername() As String
        Get
            ' Username, password and location are user-scoped strings kept side by side, each with
            ' the same empty default.
            Return CType(Me("FootfallUsername"),String)
        End Get
        Set
            Me("FootfallUsername") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property FootfallPassword() As String
        Get
            Return CType(Me("FootfallPassword"),String)
        End Get
        Set
            Me("FootfallPassword") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property FootfallLocation() As String
        Get
            Return CType(Me("FootfallLocation"),String)
        End Get
        Set
            Me("FootfallLocation") = value
        End Set
    End Property
End Class
