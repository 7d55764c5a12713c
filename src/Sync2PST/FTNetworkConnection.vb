' Opens a connection to a network share with the ANSI WNetAddConnection2 function from mpr.dll.
' ConnectNetwork cuts a file path back to its folder and fills a NETRESOURCE. It then tries a
' profile-updating connection, and if that fails, tries again in interactive mode. The constants
' give the flag, type, scope, display and error values the API uses, though only some are read
' here.
Imports System.Runtime.InteropServices
<ComVisible(False)> _
Public Class FTNetworkConnection
    ''' <summary>
    ''' The field order and types must stay as they are, because the structure is passed to the
    ''' native function by reference and marshalled field by field.
    ''' </summary>
    Public Structure NETRESOURCE
        Public dwScope As Integer
        Public dwType As Integer
        Public dwDisplayType As Integer
        Public dwUsage As Integer
        Public lpLocalName As String
        Public lpRemoteName As String
        Public lpComment As String
        Public lpProvider As String
    End Structure


    ''' <summary>
    ''' The "A" entry point takes ANSI strings, so paths and credentials are marshalled as ANSI
    ''' text.
    ''' </summary>
    Public Declare Function WNetAddConnection2 Lib "mpr.dll" Alias _
      "WNetAddConnection2A" (ByRef lpNetResource As NETRESOURCE, _
      ByVal lpPassword As String, ByVal lpUserName As String, ByVal _
      dwFlags As Integer) As Integer

    Public Const NO_ERROR As Integer = 0


    Public Const CONNECT_UPDATE_PROFILE As Integer = &H1
    Public Const CONNECT_INTERACTIVE As Integer = &H8
    Public Const CONNECT_PROMPT As Integer = &H10
    Public Const CONNECT_REDIRECT As Integer = &H80
    Public Const CONNECT_COMMANDLINE As Integer = &H800
    Public Const CONNECT_CMD_SAVECRED As Integer = &H1000

    Public Const RESOURCETYPE_DISK As Integer = &H1
    Public Const RESOURCETYPE_PRINT As Integer = &H2
    Public Const RESOURCETYPE_ANY As Integer = &H0

    Public Const RESOURCE_CONNECTED As Integer = &H1
    Public Const RESOURCE_REMEMBERED As Integer = &H3
    Public Const RESOURCE_GLOBALNET As Integer = &H2

    Public Const RESOURCEDISPLAYTYPE_DOMAIN As Integer = &H1
    Public Const RESOURCEDISPLAYTYPE_GENERIC As Integer = &H0
    Public Const RESOURCEDISPLAYTYPE_SERVER As Integer = &H2
    Public Const RESOURCEDISPLAYTYPE_SHARE As Integer = &H3

    Public Const RESOURCEUSAGE_CONNECTABLE As Integer = &H1
    Public Const RESOURCEUSAGE_CONTAINER As Integer = &H2

    ''' <summary>
    ''' These error codes are declared as Long, while the API result is an Integer.
    ''' </summary>
    Public Const ERROR_ACCESS_DENIED As Long = 5&
    Public Const ERROR_ALREADY_ASSIGNED As Long = 85&
    Public Const ERROR_BAD_DEV_TYPE As Long = 66&
    Public Const ERROR_BAD_DEVICE As Long = 1200&
    Public Const ERROR_BAD_NET_NAME As Long = 67&
    Public Const ERROR_BAD_PROFILE As Long = 1206&
    Public Const ERROR_BAD_PROVIDER As Long = 1204&
    Public Const ERROR_BUSY As Long = 170&
    Public Const ERROR_CANCELLED As Long = 1223&
    Public Const ERROR_CANNOT_OPEN_PROFILE As Long = 1205&
    Public Const ERROR_DEVICE_ALREADY_REMEMBERED As Long = 1202&
    Public Const ERROR_EXTENDED_ERROR As Long = 1208&
    Public Const ERROR_INVALID_PASSWORD As Long = 86&
    Public Const ERROR_NO_NET_OR_BAD_PATH As Long = 1203&


    ''' <summary>
    ''' The path passed in is expected to name a file on the share; its folder is what gets
    ''' connected.
    ''' </summary>
    Sub ConnectNetwork(ByVal NetworkPath As String)
        Try
            Dim k As Integer
            k = NetworkPath.LastIndexOf("\")
            ' The path "\\srv\share\x.pst" gives k = 11 and becomes "\\srv\share". In "C:\x.pst"
            ' the last backslash is at index 2, so that path is kept whole.
            If k > 2 Then NetworkPath = NetworkPath.Substring(0, k)
            Dim UserName, Password As String
            Dim NetResourcess As FTNetworkConnection.NETRESOURCE
            NetResourcess = New FTNetworkConnection.NETRESOURCE
            With NetResourcess
                .lpRemoteName = NetworkPath
                .dwDisplayType = FTNetworkConnection.RESOURCEDISPLAYTYPE_GENERIC
                .dwUsage = 0
                .dwScope = 0
                .lpLocalName = Nothing
            End With

            ' Nothing for both credentials makes the API use the current user's default
            ' credentials.
            UserName = Nothing
            Password = Nothing
            NetResourcess.dwType = FTNetworkConnection.RESOURCETYPE_ANY

            ' The first try uses CONNECT_UPDATE_PROFILE. The retry allows a credential prompt. The
            ' result of the retry is not checked.
            If WNetAddConnection2(NetResourcess, Password, UserName, CONNECT_UPDATE_PROFILE) <> NO_ERROR Then
                WNetAddConnection2(NetResourcess, Password, UserName, CONNECT_INTERACTIVE Or CONNECT_CMD_SAVECRED)
            End If

        Catch ex As Exception
            ' If ErrLog is Nothing, the error is dropped without being logged.
            FTMainVariables.ErrLog?.Log(Err(), ex.Message, "FormMain_ConnectNetwork()", "")
        End Try
    End Sub

End Class
