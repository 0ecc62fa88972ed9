Imports System.IO

Namespace BigStretch
''' <summary>
''' Form that counts active minutes on each tmrMinute tick and, at the chosen frequency, either
''' blocks with a dialog and music or shows a tray balloon, with micro-breaks on a separate shorter
''' count.
''' </summary>
Public Class BigStretch
    Private settings As clsSettings
    Friend tips As clsStretchTips
    Private audio As Audio
    Private memory As New clsMemory

    ''' <summary>
    ''' The program's folder, where settings.xml, tips.xml and the Music folder lie.
    ''' </summary>
    Private ReadOnly home As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Active minutes counted towards the next reminder and the next micro-break.
    ''' </summary>
    Friend stretchMinutes As Integer
    ''' <summary>
    ''' Grows only while micro-breaks are checked, and is reset together with stretchMinutes
    ''' whenever a full reminder fires.
    ''' </summary>
    Friend microMinutes As Integer

    ''' <summary>
    ''' Builds settings here, which btnSave_Click relies on, then fills the controls and starts the
    ''' timer only once they hold their loaded values.
    ''' </summary>
    Private Sub BigStretch_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        settings = New clsSettings(Path.Combine(home, "settings.xml"))
        ' With no settings file the controls keep their own defaults.
        If settings.LoadedOK Then
            nudFrequency.Value = settings.Frequency
            chkCustomOn.Checked = settings.CustomOn
            txtCustomMessage.Text = settings.CustomMessage
            chkIntrusiveOn.Checked = settings.IntrusiveOn
            chkMicroBreakOn.Checked = settings.MicroBreakOn
            nudMicroBreakTime.Value = settings.MicroBreakTime
        End If
        tips = New clsStretchTips(Path.Combine(home, "tips.xml"))
        audio = New Audio
        niTray.Icon = Me.Icon
        tmrMinute.Start()
    End Sub

    ''' <summary>
    ''' Copies every control back into settings and writes the file, so the next Load shows the same
    ''' values.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        settings.Frequency = nudFrequency.Value
        settings.CustomOn = chkCustomOn.Checked
        settings.CustomMessage = txtCustomMessage.Text
        settings.IntrusiveOn = chkIntrusiveOn.Checked
        settings.MicroBreakOn = chkMicroBreakOn.Checked
        settings.MicroBreakTime = nudMicroBreakTime.Value
        settings.Save()
    End Sub

    Private Sub tmrMinute_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrMinute.Tick
        MinutePassed(IdleTracker.IdleTimeInTicks)
    End Sub

    ''' <summary>
    ''' A minute counts only when the user gave some input in it.
    ''' </summary>
    Friend Sub MinutePassed(ByVal idleTicks As Integer)
        ' Idle time as long as the whole interval means no input since the previous tick; with an
        ' interval of 60000, idle 60000 is skipped and idle 0 counts.
        If idleTicks >= tmrMinute.Interval Then Exit Sub
        stretchMinutes += 1
        If chkMicroBreakOn.Checked Then microMinutes += 1
        ' The full reminder takes precedence and also clears microMinutes. With frequency 2 and
        ' micro-break time 2, the second active minute triggers Remind and no balloon follows
        ' right after it.
        If stretchMinutes >= nudFrequency.Value Then
            stretchMinutes = 0
            microMinutes = 0
            Remind()
        ElseIf chkMicroBreakOn.Checked AndAlso microMinutes >= nudMicroBreakTime.Value Then
            microMinutes = 0
            niTray.ShowBalloonTip(5000, "BigStretch", "Micro-break: look away from the screen and relax your hands.", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub Remind()
        audio.PlaySound(2)
        If chkIntrusiveOn.Checked Then
            ' The timer waits while the dialog is open, so no second reminder stacks up.
            tmrMinute.Stop()
            Dim musicDir As String = Path.Combine(home, "Music")
            If Directory.Exists(musicDir) Then
                ' Only the first mp3 that GetFiles returns is played; a missing or empty folder
                ' leaves the dialog silent.
                Dim songs As String() = Directory.GetFiles(musicDir, "*.mp3")
                If songs.Length > 0 Then audio.PlaySound(songs(0))
            End If
            ' MessageBox.Show blocks until OK, so the music plays for as long as the dialog stays
            ' open.
            MessageBox.Show(ReminderText(), "BigStretch", MessageBoxButtons.OK, MessageBoxIcon.Information)
            audio.StopMusic()
            audio.PlaySound(1)
            tmrMinute.Start()
        Else
            ' In non-intrusive mode the timer keeps running and the balloon is given a 10000 ms
            ' timeout.
            niTray.ShowBalloonTip(10000, "BigStretch", ReminderText(), ToolTipIcon.Info)
        End If
        memory.FlushMemory()
    End Sub

    Friend Function ReminderText() As String
        ' A checked custom message wins even when empty; otherwise a random tip is used if
        ' tips.xml loaded, and otherwise the fixed text.
        If chkCustomOn.Checked Then Return txtCustomMessage.Text
        If tips.LoadedOK Then Return tips.RandomTip()
        Return "Time to stand up and stretch."
    End Function

    Private Sub BigStretch_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        audio.Dispose()
    End Sub
End Class
End Namespace
