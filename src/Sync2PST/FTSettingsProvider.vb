' Stores application settings as XML files in a Settings folder under the user's roaming
' application-data folder, one file per provider class. Each subclass only overrides
' GetAppSettingsFilename, so the same read and write logic serves separate files such as
' Main.config or Task.config. Reads go through GetPropertyValues, GetValue and SettingsXML, which
' loads the file once per provider instance and caches it. Writes go through SetPropertyValues and
' SetValue into that cached document, then save the whole document. Settings carrying a
' SettingsManageabilityAttribute sit directly under the Settings root; all others sit under a
' child element named after the computer, so one file can hold per-machine values.
Option Strict On
Imports System.Xml
Imports System.Configuration
Imports System.IO

''' <summary>
''' Main.config is the file for this provider; the other category providers derive from this class
''' and replace only the file name.
''' </summary>
Public Class FTMainSettingsProvider
    Inherits FTSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Main.config"
    End Function
End Class
Public Class FTSettingsCalendarProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Calendar.config"
    End Function
End Class
Public Class FTSettingsContactProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Contact.config"
    End Function
End Class
Public Class FTSettingsEmailProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Email.config"
    End Function
End Class
Public Class FTSettingsFormSettingsProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Settings.config"
    End Function
End Class
Public Class FTSettingsJournalProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Journal.config"
    End Function
End Class
Public Class FTSettingsProvider
    Inherits SettingsProvider
    Private Const SETTINGSROOT As String = "Settings"
    Private m_SettingsXML As XmlDocument = Nothing


    ''' <summary>
    ''' Passes ApplicationName to the base instead of the supplied name, so the provider always
    ''' registers under the product or executable name.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal name As String, ByVal col As System.Collections.Specialized.NameValueCollection)
        MyBase.Initialize(Me.ApplicationName, col)
    End Sub

    ''' <summary>
    ''' The setter ignores assignments, so the name is always derived. It is the assembly's
    ''' ProductName when that is not blank, otherwise the executable's file name minus its
    ''' extension; for example, Sync.exe gives Substring(0, 8 - 4) = "Sync". Any exception is logged
    ''' and yields an empty string.
    ''' </summary>
    Public Overrides Property ApplicationName() As String
        Get
            Try
                If Application.ProductName.Trim.Length > 0 Then
                    ' If a ProductName has been defined in Assembly
                    Return System.Windows.Forms.Application.ProductName
                Else
                    ' Return the executable's name without its extension
                    Dim exeInfo As New FileInfo(System.Windows.Forms.Application.ExecutablePath)
                    Return exeInfo.Name.Substring(0, exeInfo.Name.Length - exeInfo.Extension.Length)
                End If
            Catch ex As Exception
                If ErrLog IsNot Nothing Then
                    ErrLog.Log(Err, ex.Message, "FTSettingsProvider_ApplicationName()")
                End If
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            ' Do nothing
        End Set
    End Property

    ''' <summary>
    ''' Creates the folder if it is missing. On failure it returns an empty string, and Path.Combine
    ''' then yields just the file name, which is a path relative to the current directory.
    ''' </summary>
    Public Overridable Function GetAppSettingsPath() As String
        Try
            Dim dirInfo As New DirectoryInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "braveBex", "Sync2PST", "Settings"))
            If Not dirInfo.Exists Then dirInfo.Create()
            Return dirInfo.FullName
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FTSettingsProvider__GetAppSettingsPath()")
            End If
            Return ""
        End Try
    End Function
    Public Overridable Function GetAppSettingsFilename() As String
        Return "Universal.config"
    End Function
    ''' <summary>
    ''' Writes every value, dirty or not, into the cached document, then saves the file. A failed
    ''' save is swallowed, leaving the values only in memory.
    ''' </summary>
    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
        Try
            For Each propval As SettingsPropertyValue In propvals
                SetValue(propval)
            Next
            Try
                SettingsXML.Save(System.IO.Path.Combine(GetAppSettingsPath, GetAppSettingsFilename))
            Catch ex As Exception
                'Ignore if cant save
            End Try
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FTSettingsProvider__SetPropertyValues()")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each value is marked clean and given the stored text as its SerializedValue for the settings
    ''' system to deserialize. On error, the values gathered so far are returned.
    ''' </summary>
    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, ByVal props As SettingsPropertyCollection) As SettingsPropertyValueCollection
        Dim values As New SettingsPropertyValueCollection
        Try
            For Each prop As SettingsProperty In props
                Dim value As New SettingsPropertyValue(prop)
                value.IsDirty = False
                value.SerializedValue = GetValue(prop)
                values.Add(value)
            Next
            Return values
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FTSettingsProvider__GetPropertyValues()")
            End If
            Return values
        End Try
    End Function

    ''' <summary>
    ''' The document is loaded once and then reused, so later changes to the file by others are not
    ''' seen. A missing or unloadable file yields a fresh document with only the root, which the
    ''' next save writes over the file.
    ''' </summary>
    Private ReadOnly Property SettingsXML() As XmlDocument
        Get
            If m_SettingsXML Is Nothing Then
                m_SettingsXML = New XmlDocument()
                Try
                    Dim strSettingsFilePath As String
                    strSettingsFilePath = System.IO.Path.Combine(GetAppSettingsPath, GetAppSettingsFilename)
                    If File.Exists(strSettingsFilePath) Then
                        m_SettingsXML.Load(strSettingsFilePath)
                    Else
                        CreateNewDocument()
                    End If
                Catch ex As Exception
                    CreateNewDocument()
                End Try
            End If
            Return m_SettingsXML
        End Get
    End Property

    Private Sub CreateNewDocument()
        Try
            ' The declaration is appended before the root element because XmlDocument rejects a
            ' declaration that is not the first node.
            Dim decl As XmlDeclaration = m_SettingsXML.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
            m_SettingsXML.AppendChild(decl)
            Dim Node As XmlNode = m_SettingsXML.CreateNode(XmlNodeType.Element, SETTINGSROOT, "")
            m_SettingsXML.AppendChild(Node)
        Catch ex As Exception
            ' Ignore if cant create the xml file.
        End Try
    End Sub
    ''' <summary>
    ''' Builds a path such as Settings/Left for a roaming setting, or Settings/PC1/Left for any
    ''' other setting on a computer named PC1. A missing node gives the setting's default value as
    ''' text, or an empty string when there is none. If the lookup itself throws, the empty string
    ''' is returned without the default.
    ''' </summary>
    Private Function GetValue(ByVal setting As SettingsProperty) As String
        Dim strValue As String = ""
        Try
            Dim SettingsNode As XmlNode
            If IsRoaming(setting) Then
                SettingsNode = SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & setting.Name)
            Else
                SettingsNode = SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & My.Computer.Name & "/" & setting.Name)
            End If

            If SettingsNode IsNot Nothing Then
                strValue = SettingsNode.InnerText
            Else
                If setting.DefaultValue IsNot Nothing Then
                    strValue = setting.DefaultValue.ToString
                Else
                    strValue = ""
                End If
            End If
        Catch ex As Exception
            'Value doesnt exist, return what was read so far
        End Try
        Return strValue
    End Function
    ''' <summary>
    ''' Overwrites an existing node's text, or creates the element under the root for roaming
    ''' settings or under the computer's node, creating that node on first use. A lookup that throws
    ''' counts as a missing node. A null SerializedValue or an invalid element name is logged, and
    ''' that value is not stored.
    ''' </summary>
    Private Sub SetValue(ByVal propVal As SettingsPropertyValue)
        Dim LocalMachineNode As XmlElement
        Dim SettingNode As XmlElement
        Try
            If IsRoaming(propVal.Property) Then
                SettingNode = CType(SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & propVal.Name), XmlElement)
            Else
                SettingNode = CType(SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & My.Computer.Name & "/" & propVal.Name), XmlElement)
            End If
        Catch ex As Exception
            SettingNode = Nothing
        End Try

        Try
            If SettingNode IsNot Nothing Then
                SettingNode.InnerText = propVal.SerializedValue.ToString
            Else
                If IsRoaming(propVal.Property) Then
                    SettingNode = SettingsXML.CreateElement(propVal.Name)
                    SettingNode.InnerText = propVal.SerializedValue.ToString
                    SettingsXML.SelectSingleNode(SETTINGSROOT).AppendChild(SettingNode)
                Else
                    Try
                        LocalMachineNode = CType(SettingsXML.SelectSingleNode(SETTINGSROOT & "/" & My.Computer.Name), XmlElement)
                    Catch ex As Exception
                        LocalMachineNode = SettingsXML.CreateElement(My.Computer.Name)
                        SettingsXML.SelectSingleNode(SETTINGSROOT).AppendChild(LocalMachineNode)
                    End Try
                    If LocalMachineNode Is Nothing Then
                        LocalMachineNode = SettingsXML.CreateElement(My.Computer.Name)
                        SettingsXML.SelectSingleNode(SETTINGSROOT).AppendChild(LocalMachineNode)
                    End If
                    SettingNode = SettingsXML.CreateElement(propVal.Name)
                    SettingNode.InnerText = propVal.SerializedValue.ToString
                    LocalMachineNode.AppendChild(SettingNode)
                End If
            End If
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FTSettingsProvider__SetValue()")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Any SettingsManageabilityAttribute, whatever its value, marks the setting as roaming. If
    ''' reading the attributes throws, the error is logged and the setting is treated as
    ''' per-machine.
    ''' </summary>
    Private Function IsRoaming(ByVal prop As SettingsProperty) As Boolean
        Try
            For Each Setting As DictionaryEntry In prop.Attributes
                Dim Key As Attribute = CType(Setting.Value, Attribute)
                If TypeOf Key Is SettingsManageabilityAttribute Then Return True
            Next
        Catch ex As Exception
            If ErrLog IsNot Nothing Then
                ErrLog.Log(Err, ex.Message, "FTSettingsProvider__IsRoaming()")
            End If
        End Try
        Return False
    End Function
End Class
Public Class FTSettingsTaskProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Task.config"
    End Function
End Class
''' <summary>
''' Uses the same file name as the base class default, so this provider and the base provider read
''' and write the same Universal.config.
''' </summary>
Public Class FTSettingsUniversalProvider
    Inherits FTMainSettingsProvider
    Public Overrides Function GetAppSettingsFilename() As String
        Return "Universal.config"
    End Function
End Class
