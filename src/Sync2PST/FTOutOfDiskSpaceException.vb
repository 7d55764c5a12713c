''' <summary>
''' Signals a lack of disk space; IndexingWorker rethrows its message unchanged instead of wrapping
''' it.
''' </summary>
Public Class FTOutOfDiskSpaceException
    Inherits ApplicationException

    Public Sub New()

    End Sub

    Public Sub New(ByRef msg As String)
        MyBase.New(msg)
    End Sub

    Public Sub New(ByRef msg As String, ByRef inner As Exception)
        MyBase.New(msg, inner)
    End Sub
End Class
