Imports System.Text

Module FTGetStrings

    ''' <summary>
    ''' Looks up KeyName in the given Section of the language file chosen from the Lang registry
    ''' value, and falls back to English.ini when another language lacks the key; any failure is
    ''' logged and rethrown as a generic exception.
    ''' </summary>
    Public Function GetString(ByVal Section As String, ByVal KeyName As String) As String

        Dim result As String ' This is our value for Return
        ' With a capacity of 524288 characters, GetPrivateProfileString cuts values of that length
        ' or longer to 524287 characters.
        Dim TempBuff As New StringBuilder(CInt(2 ^ 19)) ' Allocate the &H80000 Buffer for the Out
        Dim FilePath As String = ""
        Dim ValueLength As Integer

        Try
            Dim lang As String = String.Empty
            Dim LanguageFile As String = "English.ini"
10:         If FTMainVariables.ReadRegistryValue(0, "Software\braveBex\Sync2PST", "Lang", lang) = False Then
20:             If FTMainVariables.ReadRegistryValue(RegKeys.HKEY_CURRENT_USER, "Software\braveBex\Sync2PST", "Lang", lang) = False Then
                    ' Reached only when both registry reads fail; any code other than DE or FR
                    ' also ends up with English.ini below.
                    lang = "EN"
                End If
            End If

            Select Case lang
                Case "DE"
                    LanguageFile = "German.ini"
                Case "FR"
                    LanguageFile = "French.ini"
                Case Else
                    LanguageFile = "English.ini"
            End Select

40:         If IO.File.Exists(IO.Path.Combine(My.Application.Info.DirectoryPath, LanguageFile)) Then
50:             FilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, LanguageFile)
            Else
                FilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, "English.ini")
90:
            End If

100:        If Not IO.File.Exists(FilePath) Then Throw New Exception("No language file found!")

            ' We call GetPrivateProfileString and use some error happens we will use simple value instead
110:        Dim defaultValue As String = "<------->"
            ' A missing key yields the placeholder with a length of 9, not 0, so the check below
            ' relies on the placeholder text itself to detect absence.
            ValueLength = GetPrivateProfileString(Section, _
                                                 KeyName, _
                                                 defaultValue, _
                                                 TempBuff, _
                                                 TempBuff.Capacity, _
                                                 FilePath)

            ' The English retry runs only for a Lang value other than en in any case; if English
            ' also lacks the key, the placeholder text becomes the result.
            If (ValueLength <= 0 Or TempBuff.ToString = "<------->") And Not (lang.ToLower = "en") Then
                FilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, "English.ini")
                defaultValue = "<------->"
                ValueLength = GetPrivateProfileString(Section, _
                                                     KeyName, _
                                                     defaultValue, _
                                                     TempBuff, _
                                                     TempBuff.Capacity, _
                                                     FilePath)
            End If

115:        If ValueLength > 0 Then
120:            result = Replace(Left(TempBuff.ToString(), ValueLength), "\n", vbCr, 1, , vbTextCompare)
130:            result = Replace(result, "\t", " ", 1, , vbTextCompare)
            Else
140:            result = ""
            End If

        Catch ex As Exception
            ' Callers receive only the generic exception, so the original message survives only in
            ' the error log, and only when ErrLog is set.
            result = ""
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message(), "ModuleGetStrings_GetString()")
            Throw New Exception("Error have been already logged in ModuleGetStrings_GetString()")
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Managed form of kernel32's GetPrivateProfileString, which exists only on Windows. Sections
    ''' and keys are matched without regard to case, the key trimmed. The value, or lpDefault when
    ''' the key is missing, is copied to lpReturnedString; the result is its length.
    ''' </summary>
    Private Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String,
                                             ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim Value As String = lpDefault
        Dim InSection As Boolean = False
        If IO.File.Exists(lpFileName) Then
            ' The first matching key inside a matching section wins; a section header may appear
            ' more than once, because InSection is recomputed at every header.
            For Each Line As String In IO.File.ReadAllLines(lpFileName)
                Line = Line.Trim()
                If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                    InSection = String.Equals(Line.Substring(1, Line.Length - 2).Trim(), lpApplicationName, StringComparison.OrdinalIgnoreCase)
                ElseIf InSection AndAlso Line.IndexOf("=") > 0 AndAlso String.Equals(Line.Substring(0, Line.IndexOf("=")).Trim(), lpKeyName.Trim(), StringComparison.OrdinalIgnoreCase) Then
                    Value = Line.Substring(Line.IndexOf("=") + 1).Trim()
                    Exit For
                End If
            Next
        End If
        If Value.Length >= nSize Then Value = Value.Substring(0, nSize - 1)
        ' Clearing before appending matters because GetString reuses the same builder for its
        ' English retry.
        lpReturnedString.Length = 0
        lpReturnedString.Append(Value)
        Return Value.Length
    End Function

End Module
