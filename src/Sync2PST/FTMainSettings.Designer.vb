Option Strict On
Option Explicit On


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")> _
Friend NotInheritable Class FTMainSettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As FTMainSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New FTMainSettings), FTMainSettings)

    Public Shared ReadOnly Property [Default]() As FTMainSettings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Sync2PST.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property PST1Path() As String
        Get
            Return CType(Me("PST1Path"), String)
        End Get
        Set(ByVal value As String)
            Me("PST1Path") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Sync2PST.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property PST2Path() As String
        Get
            Return CType(Me("PST2Path"), String)
        End Get
        Set(ByVal value As String)
            Me("PST2Path") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.SettingsProviderAttribute(GetType(Sync2PST.FTMainSettingsProvider)), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property ShowCheckedOnly() As Boolean
        Get
            Return CType(Me("ShowCheckedOnly"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("ShowCheckedOnly") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property StoreID1() As String
        Get
            Return CType(Me("StoreID1"), String)
        End Get
        Set(ByVal value As String)
            Me("StoreID1") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property StoreID2() As String
        Get
            Return CType(Me("StoreID2"), String)
        End Get
        Set(ByVal value As String)
            Me("StoreID2") = value
        End Set
    End Property
End Class
