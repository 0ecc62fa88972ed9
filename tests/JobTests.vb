Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

' The tests share settings.xml and the bass stand-in's channels, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace BigStretch
''' <summary>
''' Each test builds and closes its own form, reading settings.xml and tips.xml from the test
''' binaries' folder.
''' </summary>
Public Class JobTests
    Private ReadOnly home As String = AppDomain.CurrentDomain.BaseDirectory

    <Fact>
    Sub MainShowsTheWindow()
        Dim shown As Boolean = False
        Dim closer As EventHandler = Nothing
        ' Runs on every idle pass of the UI loop until a form named BigStretch is open, then
        ' unhooks itself so it acts once, records whether it is visible, and closes it so main
        ' returns.
        closer = Sub(s, e)
                     Dim window As Form = Application.OpenForms("BigStretch")
                     If window Is Nothing Then Exit Sub
                     RemoveHandler Application.Idle, closer
                     shown = TypeOf window Is BigStretch AndAlso window.Visible
                     window.Close()
                 End Sub
        ' main runs the blocking message loop, so it gets its own thread; the 30-second Join makes
        ' the test fail instead of hanging.
        Dim ui As New Thread(Sub()
                                 AddHandler Application.Idle, closer
                                 modLoader.main()
                             End Sub)
        ui.Start()
        Assert.True(ui.Join(30000))
        Assert.True(shown)
    End Sub

    <Fact>
    Sub SavedSettingsShowAtTheNextStart()
        ' With no settings file the first form keeps the designer defaults, which is why 30 is
        ' expected.
        File.Delete(Path.Combine(home, "settings.xml"))
        Dim first As New BigStretch
        first.Show()
        Assert.Equal(30D, first.nudFrequency.Value)
        first.nudFrequency.Value = 20
        first.chkCustomOn.Checked = True
        first.txtCustomMessage.Text = "Up!"
        first.chkIntrusiveOn.Checked = True
        first.chkMicroBreakOn.Checked = True
        first.nudMicroBreakTime.Value = 5
        ' Runs btnSave_Click, which writes settings.xml for the second form's Load to read.
        first.btnSave.PerformClick()
        first.Close()

        Dim second As New BigStretch
        second.Show()
        ' All six values are compared in one array, so a failure shows every field at once.
        Assert.Equal(New Object() {20D, True, "Up!", True, True, 5D},
                     New Object() {second.nudFrequency.Value, second.chkCustomOn.Checked, second.txtCustomMessage.Text,
                                   second.chkIntrusiveOn.Checked, second.chkMicroBreakOn.Checked, second.nudMicroBreakTime.Value})
        second.Close()
    End Sub

    <Fact>
    Sub ReminderIsCustomMessageElseTipElsePlain()
        Dim form As New BigStretch
        form.Show()
        form.chkCustomOn.Checked = True
        form.txtCustomMessage.Text = "Up!"
        Assert.Equal("Up!", form.ReminderText())
        form.chkCustomOn.Checked = False
        ' Wrapping the result in tip tags checks that it is one whole tip entry from the file.
        Assert.Contains("<tip>" & form.ReminderText() & "</tip>", File.ReadAllText(Path.Combine(home, "tips.xml")))
        ' none.xml is expected to be absent, so the form falls back to the plain text.
        form.tips = New clsStretchTips(Path.Combine(home, "none.xml"))
        Assert.Equal("Time to stand up and stretch.", form.ReminderText())
        form.Close()
    End Sub

    <Fact>
    Sub OnlyActiveMinutesCountTowardsTheReminder()
        Dim form As New BigStretch
        form.Show()
        form.nudFrequency.Value = 2
        ' Non-intrusive mode makes Remind show a balloon instead of a blocking MessageBox.
        form.chkIntrusiveOn.Checked = False
        form.MinutePassed(0)
        ' Idle 60000 is not below the interval, so this minute is skipped; the counts go 1, 1,
        ' then 2, which reaches the frequency and resets to 0.
        form.MinutePassed(60000)
        Assert.Equal(1, form.stretchMinutes)
        form.MinutePassed(0)
        Assert.Equal(0, form.stretchMinutes)
        form.Close()
    End Sub

    <Fact>
    Sub MicroBreakComesEveryMicroBreakTime()
        Dim form As New BigStretch
        form.Show()
        ' Frequency 30 keeps the full reminder away, so the second active minute reaches
        ' micro-break time 2 and the balloon branch resets microMinutes.
        form.nudFrequency.Value = 30
        form.chkMicroBreakOn.Checked = True
        form.nudMicroBreakTime.Value = 2
        form.MinutePassed(0)
        Assert.Equal(1, form.microMinutes)
        form.MinutePassed(0)
        Assert.Equal(0, form.microMinutes)
        form.Close()
    End Sub

    <Fact>
    Sub IdleTimeComesFromTheDisplay()
        ' Idle time must be positive and cannot exceed the milliseconds since system start.
        Assert.InRange(IdleTracker.IdleTimeInTicks, 1, Environment.TickCount)
    End Sub

    <Fact>
    Sub MusicPlaysUntilStopped()
        ' Ten seconds long at the stand-in's 16000 bytes a second.
        Dim song As String = Path.Combine(Path.GetTempPath(), "bigstretch-test.mp3")
        File.WriteAllBytes(song, New Byte(159999) {})
        Dim audio As New Audio
        audio.PlaySound(song)
        ' At 2.5 seconds the song is still running, so Playing must be true; 1.5 seconds after
        ' StopMusic it must be false.
        Thread.Sleep(2500)
        Assert.True(audio.Playing())
        audio.StopMusic()
        Thread.Sleep(1500)
        Assert.False(audio.Playing())
        audio.Dispose()
    End Sub
End Class
End Namespace
