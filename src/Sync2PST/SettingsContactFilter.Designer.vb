Option Strict On
Option Explicit On


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Friend NotInheritable Class SettingsContactFilter
	Inherits Global.System.Configuration.ApplicationSettingsBase

	Private Shared defaultInstance As SettingsContactFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsContactFilter), SettingsContactFilter)

	Public Shared ReadOnly Property [Default]() As SettingsContactFilter
		Get
			Return defaultInstance
		End Get
	End Property

	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsContactProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
	Public Property SyncPrivate() As Boolean
		Get
			Return CType(Me("SyncPrivate"),Boolean)
		End Get
		Set
			Me("SyncPrivate") = value
		End Set
	End Property

	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsContactProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
	Public Property SyncCatergoriesCheck() As Boolean
		Get
			Return CType(Me("SyncCatergoriesCheck"),Boolean)
		End Get
		Set
			Me("SyncCatergoriesCheck") = value
		End Set
	End Property

	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsContactProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/200"& _ 
		"1/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"  <string>tmp</st"& _ 
		"ring>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"</ArrayOfString>")>  _
	Public Property SyncCetegoriesString() As Global.System.Collections.Specialized.StringCollection
		Get
			Return CType(Me("SyncCetegoriesString"),Global.System.Collections.Specialized.StringCollection)
		End Get
		Set
			Me("SyncCetegoriesString") = value
		End Set
	End Property

	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsContactProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("")>  _
	Public Property Setting() As String
		Get
			Return CType(Me("Setting"),String)
		End Get
		Set
			Me("Setting") = value
		End Set
	End Property

	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsContactProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
	Public Property DefaultItemType() As Long
		Get
			Return CType(Me("DefaultItemType"),Long)
		End Get
		Set
			Me("DefaultItemType") = value
		End Set
	End Property
End Class
