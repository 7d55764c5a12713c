''' <summary>
''' Holds the data for one pair of matched items, one on a left side and one on a right side. For
''' each side it keeps an entry ID, a last-modified time, a subject, a company name and a 64-bit
''' value. A message class, an unread flag and a folder ID are kept once for the pair. It has no
''' logic, since every property only reads or writes its backing field, so any comparing or copying
''' is done by the code that fills it. ComVisible(False) hides the type from COM clients.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FTIPairItems
    Private _LeftEntryID As String
    Private _RightEntryID As String
    Private _LeftLastModified As Date
    Private _RightLastModified As Date
    Private _LeftSubject As String
    Private _RightSubject As String
    Private _LeftCompanyName As String
    Private _RightCompanyName As String
    Private _UnRead As Int16
    Private _MessageClass As String

    Public Property MessageClass As String
        Get
            Return _MessageClass
        End Get
        Set(value As String)
            _MessageClass = value
        End Set
    End Property
    Public Property UnRead As Int16
        Get
            Return _UnRead
        End Get
        Set(value As Int16)
            _UnRead = value
        End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so this property and the other untyped properties below are Object.
    ''' The getter returns the stored String, and the setter converts whatever it is given to the
    ''' field's type at run time.
    ''' </summary>
    Public Property LeftCompanyName
        Get
            Return _LeftCompanyName
        End Get
        Set(value)
            _LeftCompanyName = value
        End Set
    End Property
    Public Property RightCompanyName
        Get
            Return _RightCompanyName
        End Get
        Set(value)
            _RightCompanyName = value
        End Set
    End Property
    ''' <summary>
    ''' The untyped property PrivateLeft feeds this Int64 field. Assigning it a string such as "42"
    ''' stores 42, while a value that cannot convert, such as "abc", throws InvalidCastException.
    ''' </summary>
    Private _PrivateLeft As Int64
    Private _PrivateRight As Int64

    Public Property PrivateLeft
        Get
            Return _PrivateLeft
        End Get
        Set(ByVal value)
            _PrivateLeft = value
        End Set
    End Property

    Public Property PrivateRight
        Get
            Return _PrivateRight
        End Get
        Set(ByVal value)
            _PrivateRight = value
        End Set
    End Property

    Public Property LeftEntryID As String
        Get
            Return _LeftEntryID
        End Get
        Set(ByVal value As String)
            _LeftEntryID = value
        End Set
    End Property

    Public Property RightEntryID As String
        Get
            Return _RightEntryID
        End Get
        Set(ByVal value As String)
            _RightEntryID = value
        End Set
    End Property

    Public Property LeftLastModified As Date
        Get
            Return _LeftLastModified
        End Get
        Set(ByVal value As Date)
            _LeftLastModified = value
        End Set
    End Property

    Public Property RightLastModified As Date
        Get
            Return _RightLastModified
        End Get
        Set(ByVal value As Date)
            _RightLastModified = value
        End Set
    End Property

    Public Property LeftSubject As String
        Get
            Return _LeftSubject
        End Get
        Set(ByVal value As String)
            _LeftSubject = value
        End Set
    End Property

    Public Property RightSubject As String
        Get
            Return _RightSubject
        End Get
        Set(ByVal value As String)
            _RightSubject = value
        End Set
    End Property
    Private _FolderID As Int64
    Public Property FolderID
        Get
            Return _FolderID
        End Get
        Set(ByVal value)
            _FolderID = value
        End Set
    End Property

End Class
