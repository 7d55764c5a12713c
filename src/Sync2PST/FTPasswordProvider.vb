Imports System.Data.SQLite
Public Module FTPasswordProvider

    ''' <summary>
    ''' Key passed to FTEncryption for every stored password; only its first 8 characters are used.
    ''' </summary>
    Private Const EncriptionKey As String = "CHANGEME"

    ''' <summary>
    ''' Returns the decrypted password stored for FilePath in tblStores, or an empty string when no
    ''' row exists, decryption fails or the query throws; errors are logged, not raised.
    ''' </summary>
    Public Function GetPassword(ByVal FilePath As String) As String
        Dim result As String = ""
        Dim sqlComm As String
        Try
            ' Opens the shared connection on demand and leaves it open for later calls.
            If FTMainVariables.SQLConnection.State <> ConnectionState.Open Then FTMainVariables.SQLConnection.Open()

            Using command As SQLiteCommand = FTMainVariables.SQLConnection.CreateCommand()
                sqlComm = "SELECT Password from tblStores WHERE FilePath = @FilePath"

                command.CommandText = sqlComm

                Dim fps As New SQLiteParameter("@FilePath", FilePath)
                command.Parameters.Add(fps)

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    With reader
                        If .Read Then
                            ' Only the first matching row is read.
                            result = Decrypt(.GetString(0))
                        End If
                        .Close()
                    End With
                End Using
            End Using

        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FTPasswordProvider.GetPassword()")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Stores the encrypted password for FilePath, inserting a row when none exists and updating
    ''' only when the stored value differs.
    ''' </summary>
    Public Sub AddPassword(ByVal FilePath As String, ByVal Password As String)
        Dim sqlComm As String
        Dim existingPwd As String

        Try
            If FTMainVariables.SQLConnection.State <> ConnectionState.Open Then FTMainVariables.SQLConnection.Open()

            ' Encryption comes first because the comparison below is between ciphertexts; with a
            ' fixed key and IV the same password always yields the same text, so an unchanged
            ' password causes no write.
            Password = Encrypt(Password)

            Using command As SQLiteCommand = FTMainVariables.SQLConnection.CreateCommand()
                sqlComm = "SELECT Password from tblStores WHERE FilePath = @FilePath"

                command.CommandText = sqlComm

                Dim fps As New SQLiteParameter("@FilePath", FilePath)
                command.Parameters.Add(fps)

                ' The SELECT does not use @Password, but binding it now lets the same command run
                ' the UPDATE or INSERT afterwards with both parameters in place.
                Dim passwd As New SQLiteParameter("@Password", Password)
                command.Parameters.Add(passwd)
                ' An empty command text after the read means the stored password already matches
                ' and nothing is written.
                sqlComm = ""

                Using reader As SQLiteDataReader = command.ExecuteReader()
                    With reader
                        If .Read Then
                            existingPwd = .GetString(0)
                            If existingPwd <> Password Then
                                sqlComm = "UPDATE tblStores SET Password = @Password WHERE FilePath = @FilePath"
                            End If
                        Else
                            sqlComm = "INSERT INTO tblStores (FilePath, Password) VALUES(@FilePath, @Password)"
                        End If
                        .Close()
                    End With
                End Using

                If Not String.IsNullOrEmpty(sqlComm) Then
                    command.CommandText = sqlComm
                    command.ExecuteNonQuery()
                End If

            End Using

        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FTPasswordProvider.GetPassword()")
        End Try
    End Sub

    Private Function Encrypt(ByVal Password As String) As String
        Dim result As String = ""
        Try
            result = FTEncryption.Encrypt(Password, EncriptionKey)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FTPasswordProvider.Encrypt()")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns an empty string instead of throwing when the text is not valid Base64 or does not
    ''' decrypt.
    ''' </summary>
    Private Function Decrypt(ByVal Password As String) As String
        Dim result As String = ""
        Try
            result = FTEncryption.Decrypt(Password, EncriptionKey)
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FTPasswordProvider.Decrypt()")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads the number that follows the last ulContext in an exception message and checks it
    ''' against the listed codes; for text ending in ulContext 805700610, the split gives 805700610
    ''' as the second token and the result is True.
    ''' </summary>
    Public Function IsPstPasswordProtected(ByVal ExceptionMessage As String) As String
        Dim result As Boolean = False
        Try
            If String.IsNullOrEmpty(ExceptionMessage) Then Return False

            Dim ulContextPosition As Integer = ExceptionMessage.LastIndexOf("ulContext")
            Dim ulContextString As String = ""
            ' A ulContext at index 0 also returns False, since the position must be greater than
            ' zero.
            If ulContextPosition > 0 Then
                ulContextString = ExceptionMessage.Substring(ulContextPosition)
            Else
                Return False
            End If

            Dim errCodesArray() As String = {""}
            If Not String.IsNullOrEmpty(ulContextString) Then
                ' Splitting on single spaces means two spaces after ulContext leave an empty
                ' second token, which fails TryParse and returns False.
                errCodesArray = ulContextString.Split(CChar(" "))
            Else
                Return False
            End If

            Dim currentErrorCode As Integer = 0

            If errCodesArray.Length > 1 Then
                If Not Integer.TryParse(errCodesArray(1), currentErrorCode) Then
                    Return False
                End If
            Else
                Return False
            End If

            Dim errCodes() As Integer = {805700609, 805700610}

            If currentErrorCode > 0 Then
                Dim val As Integer
                For Each val In errCodes
                    If val = currentErrorCode Then Return True
                Next
            Else
                Return False
            End If

            Return False
        Catch ex As Exception
            If FTMainVariables.ErrLog IsNot Nothing Then FTMainVariables.ErrLog.Log(Err, ex.Message, "FTMainVariables.IsPstPasswordProtected()")
        End Try
        Return result
    End Function

End Module
