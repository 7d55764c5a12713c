' Holds the data for one item that the synchronization tracks across a left and a right side:
' entry IDs, a subject and company name for each side, folder links, flags and metadata. It has no
' behaviour of its own, and each property reads or writes one backing field without validation.
' Option Strict Off matters here, because the Object-typed Sensitivity and Categories properties
' convert their values to the field types at run time.
Option Strict Off
Option Explicit On

#Region "Namespaces"

Imports System.Data.SQLite

#End Region

<System.Runtime.InteropServices.ComVisible(False)> Public Class FTItem

    'Default variables
    Private _EntryID As String = ""
    ''' <summary>
    ''' These string fields start as empty strings rather than Nothing, so callers can compare or
    ''' concatenate them before assignment. The same holds for both subjects and both company names.
    ''' </summary>
    Private _PairEntryID As String = ""
    Private _LeftSubject As String = ""
    Private _RightSubject As String = ""

    Private _LeftCompanyName As String = ""
    Private _RightCompanyName As String = ""

    ''' <summary>
    ''' The field is a Long but is exposed through the Object-typed Sensitivity property, so a value
    ''' that cannot convert to Long fails in the setter with a cast error at run time.
    ''' </summary>
    Private _Sensitivity As Long
    ''' <summary>
    ''' An Object array can hold category lists with any reference-type element. ExistCategory takes
    ''' the same Object() shape and walks it as strings.
    ''' </summary>
    Private _Categories() As Object
    Private _LastModified As Date
    Private _FolderID As Long
    Private _FolderLeftEntryID As String
    Private _FolderRightEntryID As String
    Private _UnRead As Short
    ''' <summary>
    ''' Starts True, so a new item counts as checked until a caller clears it.
    ''' </summary>
    Private _Checked As Boolean = True
    Private _Tag As Short

    ''' <summary>
    ''' Unlike the subject and company fields, MessageClass and both folder entry IDs have no
    ''' initializer and stay Nothing until set.
    ''' </summary>
    Private _MessageClass As String

    Public Property UnRead() As Short
        Get
            UnRead = _UnRead
        End Get

        Set(ByVal Value As Short)
            _UnRead = Value
        End Set
    End Property


    Public Property LeftCompanyName() As String
        Get
            LeftCompanyName = _LeftCompanyName
        End Get

        Set(ByVal Value As String)
            _LeftCompanyName = Value
        End Set
    End Property

    Public Property RightCompanyName() As String
        Get
            RightCompanyName = _RightCompanyName
        End Get

        Set(ByVal Value As String)
            _RightCompanyName = Value
        End Set
    End Property


    Public Property MessageClass() As String
        Get
            MessageClass = _MessageClass
        End Get

        Set(ByVal Value As String)
            _MessageClass = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter converts Value to Object() at run time. Passing Nothing clears the list, and a
    ''' non-array value throws an invalid cast.
    ''' </summary>
    Public Property Categories() As Object
        Get
            Categories = _Categories
        End Get

        Set(ByVal Value As Object)
            _Categories = Value
        End Set
    End Property

    Public Property Sensitivity() As Object
        Get
            Sensitivity = _Sensitivity
        End Get

        Set(ByVal Value As Object)
            _Sensitivity = Value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Checked = _Checked
        End Get

        Set(ByVal Value As Boolean)
            _Checked = Value
        End Set
    End Property

    Public Property Tag() As Short
        Get
            Tag = _Tag
        End Get

        Set(ByVal Value As Short)
            _Tag = Value
        End Set
    End Property


    Public Property EntryID() As String
        Get
            EntryID = _EntryID
        End Get

        Set(ByVal Value As String)
            _EntryID = Value
        End Set
    End Property


    Public Property PairEntryID() As String
        Get
            PairEntryID = _PairEntryID
        End Get

        Set(ByVal Value As String)
            _PairEntryID = Value
        End Set
    End Property


    Public Property LeftSubject() As String
        Get
            LeftSubject = _LeftSubject
        End Get

        Set(ByVal Value As String)
            _LeftSubject = Value
        End Set
    End Property


    Public Property RightSubject() As String
        Get
            RightSubject = _RightSubject
        End Get

        Set(ByVal Value As String)
            _RightSubject = Value
        End Set
    End Property


    Public Property LastModified() As Date
        Get
            LastModified = _LastModified
        End Get

        Set(ByVal Value As Date)
            _LastModified = Value
        End Set
    End Property

    Public Property FolderID() As Long
        Get
            FolderID = _FolderID
        End Get

        Set(ByVal Value As Long)
            _FolderID = Value
        End Set
    End Property

    Public Property DefaultItemType() As Integer
        Get
            DefaultItemType = defaultItemTypeValue
        End Get
        Set(ByVal Value As Integer)
            defaultItemTypeValue = Value
        End Set
    End Property
    ''' <summary>
    ''' This backing field is declared after its property and reads 0 until DefaultItemType is set.
    ''' </summary>
    Private defaultItemTypeValue As Integer

    Public Property FolderPath() As String
        Get
            FolderPath = folderPathValue
        End Get
        Set(ByVal Value As String)
            folderPathValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, not an empty string, so FolderPath returns Nothing until it is assigned.
    ''' </summary>
    Private folderPathValue As String

    Public Property FolderLeftEntryID() As String
        Get
            FolderLeftEntryID = _FolderLeftEntryID
        End Get
        Set(ByVal Value As String)
            _FolderLeftEntryID = Value
        End Set

    End Property

    Public Property FolderRightEntryID() As String
        Get
            FolderRightEntryID = _FolderRightEntryID
        End Get
        Set(ByVal Value As String)
            _FolderRightEntryID = Value
        End Set

    End Property

End Class
