''' <summary>
''' Watches each readable system event log on every Timer1 tick and shows an image and plays a sound
''' when a matching entry carries the current time. Timer1_Tick reads each log's last entry and
''' calls AraraShock for an Error entry or an application popup, disk or cdrom source. AraraShock
''' uses PastErrorDateTime to fire once per time slice. Double-clicking the tray icon ends the
''' program.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Starts as Nothing, so the first alert always passes the check in AraraShock.
    ''' </summary>
    Dim PastErrorDateTime As String

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = My.Computer.Screen.WorkingArea.Height / 10
        Me.Left = My.Computer.Screen.WorkingArea.Width / 10

        'スタートアップ処理をしましょう
        AraraIcon.Visible = True
        AraraIcon.ShowBalloonTip(1000)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim EventCount As Integer
        Dim EventNow As EventLog
        Dim LastEventType As Integer
        Dim LastTime As DateTime
        Dim LastSource As String

        For Each EventNow In EventLog.GetEventLogs
            Try
                EventCount = EventNow.Entries.Count
            Catch ex As Exception When TypeOf ex Is InvalidOperationException Or TypeOf ex Is UnauthorizedAccessException
                ' A log that this user may not read, such as Security, is skipped.
                EventCount = 0
            End Try
            If EventCount > 0 Then
                LastEventType = EventNow.Entries(EventCount - 1).EntryType
                LastTime = EventNow.Entries(EventCount - 1).TimeWritten
                LastSource = EventNow.Entries(EventCount - 1).Source

                ' Compares 15 characters from index 1 of both formatted times, so only entries
                ' written in this tick's time slice count.
                If LastTime.ToString.Substring(1, 15) = Now.ToString.Substring(1, 15) Then
                    If LastEventType = EventLogEntryType.Error Then
                        AraraShock()
                    End If
                    If LastSource.ToLower = "application popup" Or LastSource.ToLower = "disk" Or LastSource.ToLower = "cdrom" Then
                        AraraShock()
                    End If
                End If


            End If
            EventNow.Dispose()
        Next EventNow

    End Sub

    Sub AraraShock()
        ' A second match in the same slice, such as an Error entry from the disk source, exits
        ' here.
        If Now.ToString.Substring(1, 15) = PastErrorDateTime Then Exit Sub
        PastErrorDateTime = Now.ToString.Substring(1, 15)
        Me.BackgroundImage = My.Resources.araramushipic
        My.Computer.Audio.Play(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "arara3.wav"))
        ' 750 waits of 10 ms keep the image up about 7.5 seconds while DoEvents keeps the form
        ' responsive.
        For tens As Integer = 1 To 750
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next
        Me.BackgroundImage = Nothing
    End Sub

    Private Sub AraraIcon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AraraIcon.DoubleClick
        AraraIcon.BalloonTipText = "あららむしはいなくなりました。バイバイ!!"
        AraraIcon.ShowBalloonTip(1000)
        ' About one second, so the balloon shows before the icon is hidden and the program stops.
        For tens As Integer = 1 To 100
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(10)
        Next
        AraraIcon.Visible = False
        End
    End Sub
End Class
