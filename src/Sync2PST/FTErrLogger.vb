' Passes error reports to the shared oLib4Team logger as file log entries, at ERROR level through
' Log or Critical level through Critical, then clears the given VB error object. Critical also
' offers, once per instance, to send a bug report.
Imports JaldaRel.Licensing.Wrapper
<System.Runtime.InteropServices.ComVisible(False)>
Public Class FTErrLogger
    ''' <summary>
    ''' Set after the first Critical call reaches the prompt, whatever the answer, so this instance
    ''' never asks again.
    ''' </summary>
    Private alreadySent As Boolean

    Public Sub Log(ByRef ErrorObject As ErrObject, Optional ByRef tDescription As String = "", Optional ByRef ErrProcedure As String = "", Optional Comments As String = "")
        Try
            If oLib4Team IsNot Nothing Then
                If Not String.IsNullOrEmpty(Comments) Then
                    ' Because tDescription is ByRef, the caller's variable also gets the comments
                    ' suffix.
                    tDescription &= ": " & Comments
                End If
                If ErrorObject Is Nothing Then
                    oLib4Team.LogMsg(tDescription, 0, ErrProcedure, ELogType.ltFiles, eLogLevel.ERROR)
                Else
                    oLib4Team.LogMsg(tDescription, ErrorObject.Erl, ErrProcedure, ELogType.ltFiles, eLogLevel.ERROR)
                    ErrorObject.Clear()
                End If
            End If
        Catch
        End Try
    End Sub

    Public Sub Critical(ByRef ErrorObject As ErrObject, Optional ByRef tDescription As String = "", Optional ByRef ErrProcedure As String = "", Optional Comments As String = "")
        Try
            If oLib4Team IsNot Nothing Then
                If Not String.IsNullOrEmpty(Comments) Then
                    tDescription &= ": " & Comments
                End If
                If ErrorObject Is Nothing Then
                    oLib4Team.LogMsg(tDescription, 0, ErrProcedure, ELogType.ltFiles, eLogLevel.Critical)
                Else
                    oLib4Team.LogMsg(tDescription, ErrorObject.Erl, ErrProcedure, ELogType.ltFiles, eLogLevel.Critical)
                    ErrorObject.Clear()
                End If
            End If
            ' Clears even when oLib4Team is Nothing, so the error is dropped without being logged.
            If ErrorObject IsNot Nothing Then ErrorObject.Clear()
            If (Not alreadySent) Then
                If (AskForSend()) Then
                    If oLib4Team IsNot Nothing Then oLib4Team.ReportProblem()
                End If
                alreadySent = True
            End If
        Catch
        End Try
    End Sub

    Private Function AskForSend() As Boolean
        Try
            ' A failure here falls to the empty Catch and returns False, which skips the report.
            Return MsgBoxResult.Yes = MsgBox("Send bug report?", MsgBoxStyle.YesNo)
        Catch
        End Try
    End Function
End Class
