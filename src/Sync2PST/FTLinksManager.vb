' Keeps the full paths of the left and right PST files and keeps two link labels on FormMain in
' step with them. Setting either path shortens the shown label text to fit the width of its tree
' view and puts the full path in a tooltip.
Imports System.Runtime.InteropServices

<ComVisible(False)> _
Public Class FTLinksManager

    Private _FullPathLeft As String

    Public Property FullPathLeft() As String
        Get
            Return _FullPathLeft
        End Get
        Set(ByVal Value As String)
            _FullPathLeft = Value
            ' Label text is a property passed ByRef, so Visual Basic copies the shortened result
            ' back into the label after the call.
            Call NormalizeLink(Value, FormMain.LinkLabelPST1.Text, FormMain.TreeViewFolders1.Width)
            Call FormMain.ToolTip1.SetToolTip(FormMain.LinkLabelPST1, Value)
        End Set
    End Property

    Private _FullPathRight As String

    Public Property FullPathRight() As String
        Get
            Return _FullPathRight
        End Get
        Set(ByVal Value As String)
            _FullPathRight = Value
            Call NormalizeLink(Value, FormMain.LinkLabelPST2.Text, FormMain.TreeViewFolders2.Width)
            Call FormMain.ToolTip1.SetToolTip(FormMain.LinkLabelPST2, Value)
        End Set
    End Property

    ''' <summary>
    ''' Any error here is swallowed, so the label keeps whatever text was last written.
    ''' </summary>
    Private Sub NormalizeLink(ByVal Value As String, ByRef LinkText As String, ByVal TreeViewWidth As Long)
        Try
            If Value = "" Then
                LinkText = ""
                Exit Sub
            End If
            ' This assumes about 5 pixels per character. With a width of 200 and a 50-character
            ' path, the label shows the first 34 characters plus "...". Below a width of 30 it
            ' shows only "...".
            If Value.Length * 5 > TreeViewWidth Then
                LinkText = Value.Substring(0, Math.Max(0, TreeViewWidth \ 5 - 6)) & "..."
            Else
                LinkText = Value
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fits both labels again to the current tree view widths; an empty path leaves its label
    ''' unchanged.
    ''' </summary>
    Public Sub NormalizeTwice()
        If Not String.IsNullOrEmpty(_FullPathLeft) Then
            Call NormalizeLink(_FullPathLeft, FormMain.LinkLabelPST1.Text, FormMain.TreeViewFolders1.Width)
        End If
        If Not String.IsNullOrEmpty(_FullPathRight) Then
            Call NormalizeLink(_FullPathRight, FormMain.LinkLabelPST2.Text, FormMain.TreeViewFolders2.Width)
        End If
    End Sub

    Public Function GetPSTNames() As String
        ' Both paths must be set. Each side keeps the text after its last backslash, so
        ' "C:\a\b.pst" and "D:\c.pst" give "b.pst - c.pst".
        Return _FullPathLeft.Substring(_FullPathLeft.LastIndexOf("\") + 1) & " - " & _FullPathRight.Substring(_FullPathRight.LastIndexOf("\") + 1)
    End Function
End Class
