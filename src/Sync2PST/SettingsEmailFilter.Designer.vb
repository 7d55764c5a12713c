Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Friend NotInheritable Class SettingsEmailFilter
	Inherits Global.System.Configuration.ApplicationSettingsBase
	
	Private Shared defaultInstance As SettingsEmailFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsEmailFilter),SettingsEmailFilter)
	
	Public Shared ReadOnly Property [Default]() As SettingsEmailFilter
		Get
			Return defaultInstance
		End Get
	End Property
	
	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsEmailProvider)),  _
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
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsEmailProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
	Public Property SyncInLast() As Boolean
		Get
			Return CType(Me("SyncInLast"),Boolean)
		End Get
		Set
			Me("SyncInLast") = value
		End Set
	End Property
	
	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsEmailProvider)),  _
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
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsEmailProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
	Public Property SyncWeeks() As Long
		Get
			Return CType(Me("SyncWeeks"),Long)
		End Get
		Set
			Me("SyncWeeks") = value
		End Set
	End Property
	
	<Global.System.Configuration.UserScopedSettingAttribute(),  _
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsEmailProvider)),  _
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
	 Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsEmailProvider)),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
	Public Property DefaultItemType() As Long
		Get
			Return CType(Me("DefaultItemType"),Long)
		End Get
		Set
			Me("DefaultItemType") = value
		End Set
	End Property
End Class
