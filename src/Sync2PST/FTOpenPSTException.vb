''' <summary>
''' Exception for a PST file that could not be opened, holding the error number and the path. The
''' longer constructor also carries a file-check message and flag; the shorter one sets the flag to
''' False.
''' </summary>
Public Class FTOpenPSTException : Inherits Exception
    ''OpenPstEx exception class

    Public Property ErrorNumber As Integer
    Public Property PstPath As String
    Public Property FileCheckEx As Boolean
    Public Property FileCheckErr As String

    Public Sub New(ByVal ErrorNumber As Integer, ByVal PstPath As String)
        Me.ErrorNumber = ErrorNumber
        Me.PstPath = PstPath
        FileCheckEx = False
    End Sub
    Public Sub New(ErrorNumber As Integer, ByVal PstPath As String, ByVal FileCheckErr As String, FileCheckEx As Boolean)
        Me.ErrorNumber = ErrorNumber
        Me.PstPath = PstPath
        Me.FileCheckErr = FileCheckErr
        Me.FileCheckEx = FileCheckEx
    End Sub
End Class
