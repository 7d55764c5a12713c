' Holds one deleted item for display and selection: its entry ID and the entry ID of a paired
' item, its subject, its folder ID, entry ID and path, a company name, and a selection flag. The
' backed string fields start as empty text, so callers can compare or join them without first
' testing for Nothing.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class FTDeletedItem
    Private _DeletedItemEntryID As String = ""
    Private _PairItemEntryID As String = ""
    Private _Subject As String = ""
    Private _FolderID As Long
    Private _FolderEntryID As String = ""
    Private _CompanyName As String = ""
    ''' <summary>
    ''' New items start selected, so a caller must clear this flag to leave an item out.
    ''' </summary>
    Private _Checked As Boolean = True
    ''' <summary>
    ''' These two auto-properties have no initial value, so FolderPath is Nothing until set, unlike
    ''' the other strings.
    ''' </summary>
    Public Property DefaultItemType As Integer
    Public Property FolderPath As String
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return _Checked
        End Get
        Set(ByVal value As Boolean)
            _Checked = value
        End Set
    End Property

    Public Property DeletedItemEntryID() As String
        Get
            Return _DeletedItemEntryID
        End Get
        Set(ByVal value As String)
            _DeletedItemEntryID = value
        End Set
    End Property

    Public Property PairItemEntryID() As String
        Get
            Return _PairItemEntryID
        End Get
        Set(ByVal value As String)
            _PairItemEntryID = value
        End Set
    End Property

    Public Property Subject() As String
        Get
            Return _Subject
        End Get
        Set(ByVal value As String)
            _Subject = value
        End Set
    End Property

    Public Property FolderID() As Long
        Get
            Return _FolderID
        End Get
        Set(ByVal value As Long)
            _FolderID = value
        End Set
    End Property


    Public Property FolderEntryID() As String
        Get
            Return _FolderEntryID
        End Get
        Set(ByVal value As String)
            _FolderEntryID = value
        End Set
    End Property

End Class
