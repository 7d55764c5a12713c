Imports System.Runtime.InteropServices
Imports Redemption
Imports Sync2PST

Namespace Global.JaldaRel.Helpers

    ''' <summary>
    ''' The UI texts of the language file; FTGetStrings reads them.
    ''' </summary>
    Public NotInheritable Class LanguageHelper
        Public Shared Function GetString(ByVal Section As String, ByVal Key As String) As String
            Return FTGetStrings.GetString(Section, Key)
        End Function
    End Class

    Public NotInheritable Class FTOutlookProvider

        ''' <summary>
        ''' Logs on to the PST file. A password-protected store is opened with the given password,
        ''' else with the saved one; when both fail and AllowPrompt is set the user is asked with
        ''' FormLogon until the password fits or the dialog is cancelled. The password that opened
        ''' the store goes back through Password, and is saved when asked to.
        ''' </summary>
        Public Shared Function LogonPSTStore(ByVal Session As RDOSession, ByVal Path As String, ByVal Kind As TxStoreKind, ByVal DisplayName As Object,
                                             ByRef Password As String, ByVal SavePassword As Boolean,
                                             Optional ByVal AllowPrompt As Boolean = False, Optional ByVal Reserved1 As Boolean = False, Optional ByVal Reserved2 As Boolean = False) As RDOStore
            If String.IsNullOrEmpty(Password) Then Password = FTPasswordProvider.GetPassword(Path)
            Try
                Return Session.LogonPstStore(Path, Kind, DisplayName, Password)
            Catch ex As COMException When AllowPrompt AndAlso FTPasswordProvider.IsPstPasswordProtected(ex.Message)
            End Try

            Using Logon As New FormLogon
                Logon.FileName = Path
                Do
                    If Logon.ShowDialog() <> DialogResult.OK Then Throw New COMException("The password was not given: " & Path)
                    Try
                        Dim Store As RDOStore = Session.LogonPstStore(Path, Kind, DisplayName, Logon.Password)
                        Password = Logon.Password
                        If SavePassword Or Logon.SavePassword Then FTPasswordProvider.AddPassword(Path, Password)
                        Return Store
                    Catch ex As COMException When FTPasswordProvider.IsPstPasswordProtected(ex.Message)
                    End Try
                Loop
            End Using
        End Function

    End Class

    Public NotInheritable Class PstIndexingDisabler

        ''' <summary>
        ''' Marks the PST file as not to be indexed by the desktop search. Never throws: a missing
        ''' path is skipped and a failure only logged.
        ''' </summary>
        Public Shared Sub RemoveIndexing(ByVal PstPath As String)
            Try
                If String.IsNullOrEmpty(PstPath) OrElse Not IO.File.Exists(PstPath) Then Exit Sub
                IO.File.SetAttributes(PstPath, IO.File.GetAttributes(PstPath) Or IO.FileAttributes.NotContentIndexed)
            Catch ex As Exception
                If ErrLog IsNot Nothing Then ErrLog.Log(Err, ex.Message, "PstIndexingDisabler.RemoveIndexing()")
            End Try
        End Sub

    End Class

End Namespace
