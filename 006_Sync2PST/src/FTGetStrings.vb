Imports System.Text

Module FTGetStrings

    Public Function GetString(ByVal Section As String, ByVal KeyName As String) As String

        Dim result As String ' This is our value for Return
        Dim TempBuff As New StringBuilder(CInt(2 ^ 19)) ' Allocate the &H80000 Buffer for the Out
        Dim FilePath As String = ""
        Dim FullString As Integer

        Try
            Dim lang As String = String.Empty
            Dim EN_Language As String = "English.ini"
10:         If FTMainVariables.ReadRegistryValue(0, "Software\braveBex\Sync2PST", "Lang", lang) = False Then
20:             If FTMainVariables.ReadRegistryValue(1, "Software\braveBex\Sync2PST", "Lang", lang) = False Then
                    lang = "EN"
                End If
            End If

            Select Case lang
                Case "DE"
                    EN_Language = "German.ini"
                Case "FR"
                    EN_Language = "French.ini"
                Case Else
                    EN_Language = "English.ini"
            End Select

40:         If IO.File.Exists(IO.Path.Combine(My.Application.Info.DirectoryPath, EN_Language)) Then
50:             FilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, EN_Language)
            Else
                FilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, "English.ini")
90:
            End If

100:        If FilePath = "English.ini" Then Throw New Exception("No language file found!")

            ' We call GetPrivateProfileString and use some error happens we will use simple value instead
110:        Dim defaultValue As String = "<------->"
            FullString = GetPrivateProfileString(Section, _
                                                 KeyName, _
                                                 defaultValue, _
                                                 TempBuff, _
                                                 TempBuff.Capacity, _
                                                 FilePath)

            If (FullString <= 0 Or TempBuff.ToString = "<------->") And Not (lang.ToLower = "en") Then
                FilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, "English.ini")
                defaultValue = "<------->"
                FullString = GetPrivateProfileString(Section, _
                                                     KeyName, _
                                                     defaultValue, _
                                                     TempBuff, _
                                                     TempBuff.Capacity, _
                                                     FilePath)
            End If

115:        If FullString > 0 Then
120:            result = Replace(Left(TempBuff.ToString(), FullString), "\n", vbCr, 1, , vbTextCompare)
130:            result = Replace(result, "\t", " ", 1, , vbTextCompare)
            Else
140:            result = ""
            End If

        Catch ex As Exception
            result = ""
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message(), "ModuleGetStrings_GetString()")
            Throw New Exception("Error have been already logged in ModuleGetStrings_GetString()")
        End Try

        Return result
    End Function

    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" Alias "GetPrivateProfileStringA" _
        (ByVal lpApplicationName As String, _
         ByVal lpKeyName As String, _
         ByVal lpDefault As String, _
         ByVal lpReturnedString As StringBuilder, _
         ByVal nSize As Integer, _
         ByVal lpFileName As String) As Integer

End Module
