<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Friend NotInheritable Class SettingsFormSettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsFormSettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsFormSettings()),SettingsFormSettings)
    
    Public Shared ReadOnly Property [Default]() As SettingsFormSettings
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property UpdateManually() As Boolean
        Get
            Return CType(Me("UpdateManually"),Boolean)
        End Get
        Set
            Me("UpdateManually") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property CheckShowChanges() As Boolean
        Get
            Return CType(Me("CheckShowChanges"),Boolean)
        End Get
        Set
            Me("CheckShowChanges") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property IfConflict() As Integer
        Get
            Return CType(Me("IfConflict"),Integer)
        End Get
        Set
            Me("IfConflict") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property MailSender() As Integer
        Get
            Return CType(Me("MailSender"),Integer)
        End Get
        Set
            Me("MailSender") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property MailSent() As Integer
        Get
            Return CType(Me("MailSent"),Integer)
        End Get
        Set
            Me("MailSent") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property PostPoster() As Integer
        Get
            Return CType(Me("PostPoster"),Integer)
        End Get
        Set
            Me("PostPoster") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property PostCreation() As Integer
        Get
            Return CType(Me("PostCreation"),Integer)
        End Get
        Set
            Me("PostCreation") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property ContactCompany() As Integer
        Get
            Return CType(Me("ContactCompany"),Integer)
        End Get
        Set
            Me("ContactCompany") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property ContactEmail() As Integer
        Get
            Return CType(Me("ContactEmail"),Integer)
        End Get
        Set
            Me("ContactEmail") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property AppStart() As Integer
        Get
            Return CType(Me("AppStart"),Integer)
        End Get
        Set
            Me("AppStart") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property AppEnd() As Integer
        Get
            Return CType(Me("AppEnd"),Integer)
        End Get
        Set
            Me("AppEnd") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property TaskDue() As Integer
        Get
            Return CType(Me("TaskDue"),Integer)
        End Get
        Set
            Me("TaskDue") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property TaskStart() As Double
        Get
            Return CType(Me("TaskStart"),Double)
        End Get
        Set
            Me("TaskStart") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property TaskStatus() As Integer
        Get
            Return CType(Me("TaskStatus"),Integer)
        End Get
        Set
            Me("TaskStatus") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property JournalStart() As Integer
        Get
            Return CType(Me("JournalStart"),Integer)
        End Get
        Set
            Me("JournalStart") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property JournalEnd() As Integer
        Get
            Return CType(Me("JournalEnd"),Integer)
        End Get
        Set
            Me("JournalEnd") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property JournalType() As Integer
        Get
            Return CType(Me("JournalType"),Integer)
        End Get
        Set
            Me("JournalType") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property UpdateHourly() As Boolean
        Get
            Return CType(Me("UpdateHourly"),Boolean)
        End Get
        Set
            Me("UpdateHourly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property UpdateDaily() As Boolean
        Get
            Return CType(Me("UpdateDaily"),Boolean)
        End Get
        Set
            Me("UpdateDaily") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property UdateWeekly() As Boolean
        Get
            Return CType(Me("UdateWeekly"),Boolean)
        End Get
        Set
            Me("UdateWeekly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property UpdateMonthly() As Boolean
        Get
            Return CType(Me("UpdateMonthly"),Boolean)
        End Get
        Set
            Me("UpdateMonthly") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
    Public Property SelectedTimeIndex() As Long
        Get
            Return CType(Me("SelectedTimeIndex"),Long)
        End Get
        Set
            Me("SelectedTimeIndex") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("900")>  _
    Public Property EverySeconds() As Long
        Get
            Return CType(Me("EverySeconds"),Long)
        End Get
        Set
            Me("EverySeconds") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
    Public Property EveryLeft() As Long
        Get
            Return CType(Me("EveryLeft"),Long)
        End Get
        Set
            Me("EveryLeft") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Time1Bool() As Boolean
        Get
            Return CType(Me("Time1Bool"),Boolean)
        End Get
        Set
            Me("Time1Bool") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Time2Bool() As Boolean
        Get
            Return CType(Me("Time2Bool"),Boolean)
        End Get
        Set
            Me("Time2Bool") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Time3Bool() As Boolean
        Get
            Return CType(Me("Time3Bool"),Boolean)
        End Get
        Set
            Me("Time3Bool") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 08:30:00")>  _
    Public Property Time1() As Date
        Get
            Return CType(Me("Time1"),Date)
        End Get
        Set
            Me("Time1") = Date.SpecifyKind(value, DateTimeKind.Local)
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 13:00:00")>  _
    Public Property Time2() As Date
        Get
            Return CType(Me("Time2"),Date)
        End Get
        Set
            Me("Time2") = Date.SpecifyKind(value, DateTimeKind.Local)
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 17:00:00")>  _
    Public Property Time3() As Date
        Get
            Return CType(Me("Time3"),Date)
        End Get
        Set
            Me("Time3") = Date.SpecifyKind(value, DateTimeKind.Local)
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Sun() As Boolean
        Get
            Return CType(Me("Sun"),Boolean)
        End Get
        Set
            Me("Sun") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Mon() As Boolean
        Get
            Return CType(Me("Mon"),Boolean)
        End Get
        Set
            Me("Mon") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Tue() As Boolean
        Get
            Return CType(Me("Tue"),Boolean)
        End Get
        Set
            Me("Tue") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Thu() As Boolean
        Get
            Return CType(Me("Thu"),Boolean)
        End Get
        Set
            Me("Thu") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Fri() As Boolean
        Get
            Return CType(Me("Fri"),Boolean)
        End Get
        Set
            Me("Fri") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Sat() As Boolean
        Get
            Return CType(Me("Sat"),Boolean)
        End Get
        Set
            Me("Sat") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property Wed() As Boolean
        Get
            Return CType(Me("Wed"),Boolean)
        End Get
        Set
            Me("Wed") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsFormSettingsProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("05/30/2008 16:00:00")>  _
    Public Property TimeMonth() As Date
        Get
            Return CType(Me("TimeMonth"),Date)
        End Get
        Set
            Me("TimeMonth") = Date.SpecifyKind(value, DateTimeKind.Local)
        End Set
    End Property
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Friend NotInheritable Class SettingsJournalFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsJournalFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsJournalFilter()),SettingsJournalFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsJournalFilter
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsJournalProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsJournalProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsJournalProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsJournalProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsJournalProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XM"& _ 
        "LSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"  <string>tmp</st"& _ 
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsJournalProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
    Public Property DefaultItemType() As Long
        Get
            Return CType(Me("DefaultItemType"),Long)
        End Get
        Set
            Me("DefaultItemType") = value
        End Set
    End Property
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Friend NotInheritable Class SettingsUniversalFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsUniversalFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsUniversalFilter()),SettingsUniversalFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsUniversalFilter
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsUniversalProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsUniversalProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsUniversalProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XM"& _ 
        "LSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"  <string>tmp</st"& _ 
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsUniversalProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("-1")>  _
    Public Property DefaultItemType() As String
        Get
            Return CType(Me("DefaultItemType"),String)
        End Get
        Set
            Me("DefaultItemType") = value
        End Set
    End Property
End Class

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Friend NotInheritable Class SettingsTaskFilter
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As SettingsTaskFilter = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New SettingsTaskFilter()),SettingsTaskFilter)
    
    Public Shared ReadOnly Property [Default]() As SettingsTaskFilter
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsTaskProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsTaskProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property SyncDoNotCompleted() As Boolean
        Get
            Return CType(Me("SyncDoNotCompleted"),Boolean)
        End Get
        Set
            Me("SyncDoNotCompleted") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsTaskProvider)),  _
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsTaskProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XM"& _ 
        "LSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"  <string>tmp</st"& _ 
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
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SettingsProviderAttribute(GetType(FTSettingsTaskProvider)),  _
     Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
    Public Property DefaultItemType() As Long
        Get
            Return CType(Me("DefaultItemType"),Long)
        End Get
        Set
            Me("DefaultItemType") = value
        End Set
    End Property
End Class
