' Drives the tray icon on FormMain, showing either a fixed icon for each state or a looping
' twelve-frame animation. Init must run first, because it creates the timer that SetIcon and
' Animate enable and disable. Animate loads the frames into the Image array, and each timer tick
' shows the next one.
Option Strict Off
Option Explicit On

Imports System.Resources
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices
Imports System.Threading

<ComVisible(False)> _
Public Class FTTrayIcon
    Private m_animationIcons As Collection
    ''' <summary>
    ''' The upper bound of 11 gives twelve slots, one for each frame loaded in Animate.
    ''' </summary>
    Private Image(11) As Icon
    Private Start As Boolean = False
    Private WithEvents Timer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Index of the current frame for Timer_Tick, kept across ticks.
    ''' </summary>
    Dim i As Short = 0

    Public Sub Init()
        Try
            ' A Windows Forms timer raises Tick on the thread that runs the message loop. At 150
            ' ms per tick, a full twelve-frame cycle takes 1.8 seconds.
            Timer = New System.Windows.Forms.Timer()
            Timer.Enabled = False
            Timer.Interval = 150
            SetIcon(TrayIconState.EMPTY_MODE)
        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ClassIconTray_Init()", "")
        End Try
    End Sub

    Public Sub SetIcon(ByVal Value As Short)
        Try
            ' The value 1 starts the animation. Every other value shows a fixed icon and stops the
            ' timer, which ends any running animation.
            If Value.Equals(1) Then
                Animate()
            Else
110:            FormMain.NotifyIconTray.Icon = GetSyncIcon(Value)
                Timer.Enabled = False
            End If
        Catch ex As Exception
            Throw New System.Exception("Error have been already logged in ClassIconTray_Animate()")
        End Try
    End Sub

    Private Sub Animate()
        Dim j As Short
        Try
            ' Values 3 to 14 map to sync2pst_12 down to sync2pst_1. Frame 0 is therefore
            ' sync2pst_12, and the resources play in descending order.
            For j = 0 To 11
110:            Image(j) = GetSyncIcon(CShort(j + 3))
            Next
            j = 0
            Timer.Enabled = True

        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ClassIconTray_Animate()", "")
            Throw New System.Exception("Error have been already logged in ClassIconTray_Animate()")
        End Try
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        Try
            FormMain.NotifyIconTray.Icon = Image(CInt(i))
            i = i + 1
            ' Wraps at Image.Length, which is 12, so the tick after frame 11 shows frame 0 again.
            If (i = Image.Length) Then
                i = 0
            End If
        Catch ex As Exception
            If Not ErrLog Is Nothing Then ErrLog.Log(Err(), ex.Message, "ClassIconTray_StartAnimation()", "")
        End Try
    End Sub

    Private Function GetSyncIcon(ByVal Direction As Short) As Icon
        Try
            ' A value not listed falls out of the Select, and the function returns Nothing, as it
            ' also does on any exception.
            Select Case (Direction)
                Case FTTrayDirection.ftNone 'none
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_1
                Case FTTrayDirection.ftUnreadMail
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_1
                Case FTTrayDirection.Failed
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_main_failed
                Case 3
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_12
                Case 4
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_11
                Case 5
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_10
                Case 6
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_9
                Case 7
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_8
                Case 8
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_7
                Case 9
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_6
                Case 10
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_5
                Case 11
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_4
                Case 12
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_3
                Case 13
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_2
                Case 14
                    Return My.ResourcesTray.ResourceTrayAnimation.sync2pst_1
            End Select
        Catch
            Return Nothing
        End Try
    End Function
End Class
