Imports System.Reflection
Imports Mute4
Imports OpenNETCF.WindowsCE.Notification

' The forms share settings.ini beside Mute4.exe and the process environment.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real Form1 and Settings; the queue and sound stand-ins keep their state in a
''' temporary folder of each test.
''' </summary>
Public Class Mute4Tests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' settings.ini sits in the test's base directory. It is deleted before and after every test,
    ''' so each Form1 starts from defaults unless WriteSettings supplies a file.
    ''' </summary>
    Private ReadOnly _settings As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.ini")
    Private ReadOnly _restorer As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "\SetNormalProfile.exe"
    ''' <summary>
    ''' Every form a test creates is kept here so Dispose can dispose it.
    ''' </summary>
    Private ReadOnly _forms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("NOTIFY_QUEUE_FILE", Path.Combine(_dir, "queue.txt"))
        Environment.SetEnvironmentVariable("SOUND_STATE_FILE", Path.Combine(_dir, "sound.txt"))
        ' File.Delete does not throw when the file is missing, so a first run starts cleanly.
        System.IO.File.Delete(_settings)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In _forms
            f.Dispose()
        Next
        System.IO.File.Delete(_settings)
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>
    ''' Shows the form and pumps pending messages, so its load work has finished before any
    ''' assertion runs.
    ''' </summary>
    Private Function Start() As Form1
        Dim f As New Form1
        _forms.Add(f)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Calls the protected OnMouseDown through reflection with a left-button, single-click event at
    ''' 0,0. This takes the same path as a tap on the screen without needing a real pointer.
    ''' </summary>
    Private Shared Sub Tap(ByVal button As Control)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(button, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
    End Sub

    ''' <summary>
    ''' Looks up each handle's trigger. Reading the queue fires any notification whose time has
    ''' passed, so only the pending ones are returned.
    ''' </summary>
    Private Shared Function Queue() As UserNotificationTrigger()
        Return Notify.GetUserNotificationHandles().Select(Function(h) Notify.GetUserNotification(h).UserNotificationTrigger).ToArray()
    End Function

    Private ReadOnly Property Sound() As String
        Get
            Return System.IO.File.ReadAllText(Path.Combine(_dir, "sound.txt")).Trim()
        End Get
    End Property

    ''' <summary>
    ''' Re-reads settings.ini from disk on every call, so the assertion sees what was actually saved
    ''' rather than what is in memory.
    ''' </summary>
    Private Function Saved(ByVal section As String, ByVal key As String) As String
        Return New NorveTec.Ini.File(_settings).Section(section).StringValue(key)
    End Function

    Private Sub WriteSettings(ByVal text As String)
        System.IO.File.WriteAllText(_settings, text)
    End Sub

    ''' <summary>
    ''' Allows five seconds either way, because the expected time is taken only after the click has
    ''' queued the restore.
    ''' </summary>
    Private Shared Sub AssertAbout(ByVal expected As DateTime, ByVal actual As DateTime)
        Assert.InRange(actual, expected.AddSeconds(-5), expected.AddSeconds(5))
    End Sub

    <Fact>
    Public Sub FirstStartWritesDefaultSettingsAndShowsVibrateFor15Minutes()
        Dim f As Form1 = Start()

        ' With no settings.ini the defaults are Vibrate and 15 minutes, and the file is written
        ' with five presets in ascending order.
        Assert.Equal("Vibrate", f.WP7ButtonProfile.Text)
        Assert.Equal("15 minutes", f.WP7ButtonTime.Text)
        Dim ini As New NorveTec.Ini.File(_settings)
        Assert.NotNull(ini.Section("Settings"))
        Assert.Equal({"15", "30", "60", "120", "180"}, ini.Section("Timeouts").Keys.Select(Function(k) ini.Section("Timeouts").StringValue(k)))
    End Sub

    <Fact>
    Public Sub ProfileButtonsToggleVibrateAndSilentOnBothPanels()
        Dim f As Form1 = Start()

        Tap(f.WP7ButtonProfile)
        Assert.Equal("Silent", f.WP7ButtonProfile.Text)
        Assert.Equal("Silent", f.WP7ButtonProfile2.Text)
        Tap(f.WP7ButtonProfile2)
        Assert.Equal("Vibrate", f.WP7ButtonProfile.Text)
        Assert.Equal("Vibrate", f.WP7ButtonProfile2.Text)
    End Sub

    <Fact>
    Public Sub TimeButtonStepsThroughThePresetsAndWraps()
        Dim f As Form1 = Start()
        Dim seen As New List(Of String)

        ' Starting from 15 minutes, five taps step through 30, 60, 120 and 180 and then wrap back
        ' to 15. The hour labels end with a space, as asserted.
        For i As Integer = 1 To 5
            Tap(f.WP7ButtonTime)
            seen.Add(f.WP7ButtonTime.Text)
        Next

        Assert.Equal({"30 minutes", "1 hour ", "2 hours ", "3 hours ", "15 minutes"}, seen)
    End Sub

    <Fact>
    Public Sub SetInBasicModeQueuesTheRestoreMutesAndSaves()
        Dim f As Form1 = Start()
        ' One profile tap selects Silent and one time tap selects 30 minutes. Set then queues a
        ' single restore about 30 minutes ahead, sets sound to "0 None", saves these choices and
        ' hides the form.
        Tap(f.WP7ButtonProfile)
        Tap(f.WP7ButtonTime)

        f.MenuItemSet.PerformClick()

        Dim queued As UserNotificationTrigger = Assert.Single(Queue())
        Assert.Equal(_restorer, queued.Application)
        AssertAbout(DateTime.Now.AddMinutes(30), queued.StartTime)
        Assert.Equal("0 None", Sound)
        Assert.Equal("0", Saved("Settings", "VibrateIsDefault"))
        Assert.Equal("30", Saved("Settings", "CurrentTimeout"))
        Assert.Equal("0", Saved("Settings", "Advanced"))
        Assert.Equal("0", Saved("Settings", "SetAt"))
        Assert.False(f.Visible)
    End Sub

    <Fact>
    Public Sub AdvancedModeQueuesTheMinutesChosenAndComesBack()
        Dim f As Form1 = Start()
        ' Advanced mode enables its panel and renames the menu item "Basic". The minutes come from
        ' NumericUpDownMinutes instead of the presets, and the default Vibrate gives "0 Vibrate".
        f.MenuItemAdvanced.PerformClick()
        Assert.True(f.PanelAdvanced.Enabled)
        Assert.Equal("Basic", f.MenuItemAdvanced.Text)
        f.NumericUpDownMinutes.Value = 45

        f.MenuItemSet.PerformClick()

        AssertAbout(DateTime.Now.AddMinutes(45), Assert.Single(Queue()).StartTime)
        Assert.Equal("0 Vibrate", Sound)
        Assert.Equal("1", Saved("Settings", "Advanced"))
        ' A new Form1 reads Advanced=1 from the saved file and opens in advanced mode.
        Dim again As Form1 = Start()
        Assert.True(again.PanelAdvanced.Enabled)
        Assert.False(again.PanelBasic.Enabled)
    End Sub

    <Fact>
    Public Sub ExactTimeQueuesExactlyThatTimeAndComesBack()
        Dim f As Form1 = Start()
        f.MenuItemAdvanced.PerformClick()
        Tap(f.WP7ButtonExact)
        Dim tomorrow As DateTime = DateTime.Today.AddDays(1)
        f.DateTimePickerDate.Value = tomorrow
        ' The restore time is the date from one picker plus the time of day from the other, here
        ' tomorrow at 10:20:30, and it is asserted to be exact.
        f.DateTimePickerTime.Value = DateTime.Today.Add(New TimeSpan(10, 20, 30))

        f.MenuItemSet.PerformClick()

        Assert.Equal(tomorrow.Add(New TimeSpan(10, 20, 30)), Assert.Single(Queue()).StartTime)
        Assert.Equal("1", Saved("Settings", "SetAt"))
        Dim again As Form1 = Start()
        Assert.True(again.PanelSetAt.Enabled)
        Assert.False(again.PanelSetTo.Enabled)
    End Sub

    <Fact>
    Public Sub PendingRestoreShowsTheOverlayUntilCancelRestoresNow()
        ' A restore queued an hour ahead before the form opens makes it show the TimerExists
        ' overlay and disable Set and Advanced. Tapping the overlay button empties the queue, sets
        ' sound to "0 On" and removes the overlay.
        Notify.RunAppAtTime(_restorer, DateTime.Now.AddHours(1))
        Dim f As Form1 = Start()

        Dim overlay As TimerExists = Assert.Single(f.Controls.OfType(Of TimerExists))
        Assert.StartsWith("The normal profile will be restored at ", overlay.Label1.Text)
        Assert.False(f.MenuItemSet.Enabled)
        Assert.False(f.MenuItemAdvanced.Enabled)

        Tap(overlay.WP7Button1)

        Assert.Empty(Queue())
        Assert.Equal("0 On", Sound)
        Assert.Empty(f.Controls.OfType(Of TimerExists))
        Assert.True(f.MenuItemSet.Enabled)
        Assert.True(f.MenuItemAdvanced.Enabled)
    End Sub

    <Fact>
    Public Sub SettingsEditsThePresetsThatTheMainScreenSteps()
        ' The presets are written unsorted (60, 15, 30) with LF line endings, and
        ' CurrentTimeout=30 picks "30 minutes".
        WriteSettings("[Settings]" & vbLf & "CurrentTimeout=30" & vbLf & "[Timeouts]" & vbLf & "T1=60" & vbLf & "T2=15" & vbLf & "T3=30")
        Dim f As Form1 = Start()
        Assert.Equal("30 minutes", f.WP7ButtonTime.Text)
        Dim shown As String() = Nothing
        Dim drive As EventHandler = Nothing
        ' The Settings dialog opened by MenuItemSettings is still open when Application.Idle
        ' fires, so this handler drives it from inside that dialog's message loop. It unhooks
        ' itself as soon as it finds the dialog, so it acts only once. It removes the second
        ' sorted item (30), adds 45 and confirms.
        drive = Sub()
                    Dim s As Settings = Application.OpenForms.OfType(Of Settings).FirstOrDefault()
                    If s Is Nothing Then Return
                    RemoveHandler Application.Idle, drive
                    shown = s.ListBoxTimeouts.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
                    s.ListBoxTimeouts.SelectedIndex = 1
                    Tap(s.WP7ButtonRemove)
                    s.NumericUpDownNewTime.Value = 45
                    Tap(s.WP7ButtonAdd)
                    s.MenuItemOK.PerformClick()
                End Sub
        AddHandler Application.Idle, drive

        f.MenuItemSettings.PerformClick()

        Assert.Equal({"15", "30", "60"}, shown)
        ' After OK the current preset is asserted to be the first one, 15, and the next tap gives
        ' 45. The saved keys are T1=45 and T2=60, and T3 is gone.
        Assert.Equal("15 minutes", f.WP7ButtonTime.Text)
        Tap(f.WP7ButtonTime)
        Assert.Equal("45 minutes", f.WP7ButtonTime.Text)
        Assert.Equal("15", Saved("Settings", "CurrentTimeout"))
        Assert.Equal("45", Saved("Timeouts", "T1"))
        Assert.Equal("60", Saved("Timeouts", "T2"))
        Assert.Null(Saved("Timeouts", "T3"))
    End Sub

    <Fact>
    Public Sub RestoreWhoseTimeHasPassedRunsSetNormalProfileAndShowsNoOverlay()
        Notify.RunAppAtTime(_restorer, DateTime.Now.AddSeconds(1))
        Threading.Thread.Sleep(1500)

        Dim f As Form1 = Start()

        Assert.Empty(f.Controls.OfType(Of TimerExists))
        Assert.True(f.MenuItemSet.Enabled)
        Dim state As New FileInfo(Path.Combine(_dir, "sound.txt"))
        ' The started process runs on its own, so this polls every 100 ms, up to ten seconds,
        ' until the sound file has content.
        For waited As Integer = 1 To 100
            state.Refresh()
            If state.Exists AndAlso state.Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("0 On", Sound)
    End Sub

    <Fact>
    Public Sub ButtonDrawsItsBorderAndTextGreyWhenDisabled()
        Dim f As Form1 = Start()
        Dim button As WP7Button = f.WP7ButtonProfile
        ' Samples every pixel across the middle row of the button's drawing and returns the
        ' distinct colours. Enabled, the row contains white; disabled, it contains
        ' InactiveForeColor and no white.
        Dim colours = Function()
                          Using picture As New Drawing.Bitmap(button.Width, button.Height)
                              button.DrawToBitmap(picture, New Drawing.Rectangle(0, 0, button.Width, button.Height))
                              Return Enumerable.Range(0, button.Width).Select(Function(x) picture.GetPixel(x, button.Height \ 2).ToArgb()).Distinct().ToArray()
                          End Using
                      End Function

        Assert.Contains(Drawing.Color.White.ToArgb(), colours())
        button.Enabled = False
        Assert.Contains(button.InactiveForeColor.ToArgb(), colours())
        Assert.DoesNotContain(Drawing.Color.White.ToArgb(), colours())
    End Sub

    <Fact>
    Public Sub PresetsAreShownSortedAndInvalidOnesDropped()
        ' 0 and "x" are dropped, and the rest are sorted into 1, 60 and 135. Starting at "1
        ' minute", the taps give 60, then 135 (2 × 60 + 15, "2 hours 15 minutes"), then wrap back
        ' to 1.
        WriteSettings("[Settings]" & vbLf & "CurrentTimeout=1" & vbLf & "[Timeouts]" & vbLf & "T1=135" & vbLf & "T2=1" & vbLf & "T3=60" & vbLf & "T4=0" & vbLf & "T5=x")
        Dim f As Form1 = Start()
        Dim seen As New List(Of String) From {f.WP7ButtonTime.Text}
        For i As Integer = 1 To 3
            Tap(f.WP7ButtonTime)
            seen.Add(f.WP7ButtonTime.Text)
        Next
        Assert.Equal({"1 minute", "1 hour ", "2 hours 15 minutes", "1 minute"}, seen)

        ' With no valid preset the defaults are used, but only in memory.
        WriteSettings("[Timeouts]" & vbLf & "T1=0")
        ' The first tap from the default 15 gives 30. The file still holds only T1, so the
        ' defaults were not saved.
        Dim g As Form1 = Start()
        Tap(g.WP7ButtonTime)
        Assert.Equal("30 minutes", g.WP7ButtonTime.Text)
        Assert.Equal({"T1"}, New NorveTec.Ini.File(_settings).Section("Timeouts").Keys)
    End Sub

    <Fact>
    Public Sub SavedExactTimeInBasicModeStillSetsTheBasicPreset()
        ' A saved SetAt=1 without Advanced leaves the basic panel active, and Set uses the basic
        ' preset of 15 minutes instead of an exact time.
        WriteSettings("[Settings]" & vbLf & "SetAt=1")
        Dim f As Form1 = Start()
        Assert.True(f.PanelBasic.Enabled)

        f.MenuItemSet.PerformClick()

        AssertAbout(DateTime.Now.AddMinutes(15), Assert.Single(Queue()).StartTime)
    End Sub

    <Fact>
    Public Sub PastExactTimeIsRejectedAndChangesNothing()
        Dim f As Form1 = Start()
        f.MenuItemAdvanced.PerformClick()
        Tap(f.WP7ButtonExact)
        ' A date of yesterday puts the restore in the past.
        f.DateTimePickerDate.Value = DateTime.Today.AddDays(-1)
        Dim warned As String = Nothing
        Dim dismiss As EventHandler = Nothing
        dismiss = Sub()
                      ' The warning box is any open form other than f. Its title is recorded and
                      ' the box is closed so that PerformClick can return.
                      Dim box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o IsNot f)
                      If box Is Nothing Then Return
                      RemoveHandler Application.Idle, dismiss
                      warned = box.Text
                      box.Close()
                  End Sub
        AddHandler Application.Idle, dismiss

        f.MenuItemSet.PerformClick()

        Assert.Equal("Mute4", warned)
        ' After the rejection nothing is queued, the sound file was never written, SetAt is not
        ' saved and the form stays visible.
        Assert.Empty(Queue())
        Assert.False(System.IO.File.Exists(Path.Combine(_dir, "sound.txt")))
        Assert.Null(Saved("Settings", "SetAt"))
        Assert.True(f.Visible)
    End Sub

    <Fact>
    Public Sub SettingsListKeepsItsRulesAndCancelChangesNothing()
        ' The dialog is fed an in-memory file directly. The 0 preset is left out, the list is
        ' shown sorted, and Add starts disabled.
        Dim ini As New NorveTec.Ini.File
        ini.LoadData("[Timeouts]" & vbLf & "T1=60" & vbLf & "T2=0" & vbLf & "T3=15")
        Dim s As New Settings
        _forms.Add(s)
        s.SetIni(ini)
        Dim items = Function() s.ListBoxTimeouts.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
        Assert.Equal({"15", "60"}, items())
        Assert.False(s.WP7ButtonAdd.Enabled)

        ' Each Add disables the button again. Adding 30 a second time leaves a single 30 in the
        ' list.
        For Each value As Integer In {30, 30, 90}
            s.NumericUpDownNewTime.Value = value
            Assert.True(s.WP7ButtonAdd.Enabled)
            Tap(s.WP7ButtonAdd)
            Assert.False(s.WP7ButtonAdd.Enabled)
        Next
        Assert.Equal({"15", "30", "60", "90"}, items())

        ' Four removals at the top leave only 90, and Remove is then disabled, so the list never
        ' becomes empty.
        For i As Integer = 1 To 4
            s.ListBoxTimeouts.SelectedIndex = 0
            Tap(s.WP7ButtonRemove)
        Next
        Assert.Equal({"90"}, items())
        Assert.False(s.WP7ButtonRemove.Enabled)

        ' Cancel leaves the file's Timeouts exactly as loaded, including the invalid T2.
        s.MenuItemCancel.PerformClick()
        Assert.Equal(DialogResult.Cancel, s.DialogResult)
        Assert.Equal({"T1", "T2", "T3"}, ini("Timeouts").Keys)
    End Sub

    <Fact>
    Public Sub OverlayShowsTheDateOnlyForADayOrMoreAhead()
        ' 23 hours ahead, the overlay shows only the time; two days ahead, it shows the time and
        ' the date.
        Dim later As DateTime = DateTime.Now.AddHours(23)
        Dim days As DateTime = DateTime.Now.AddDays(2)

        Assert.Equal("The normal profile will be restored at " & later.ToShortTimeString() & ".", New TimerExists(later).Label1.Text)
        Assert.Equal("The normal profile will be restored at " & days.ToShortTimeString() & " on " & days.ToShortDateString() & ".", New TimerExists(days).Label1.Text)
    End Sub

End Class
