Imports NorveTec.Ini
Imports System.Reflection
Imports System.IO


''' <summary>
''' Main screen. It schedules SetNormalProfile.exe through the notification queue before muting, and
''' keeps its preferences and preset spans in settings.ini next to the executable.
''' </summary>
Public Class Form1

#Region "Vars"

    ' Available timeouts (in minutes)
    Private _timeouts As New List(Of Integer)
    ' the default value of the Do Vibrate button on startup
    Private _doVibrate As Boolean = True
    ' are we in advanced mode
    Private _advanced As Boolean = False
    ' use advanced mode to set a specific time
    Private _setat As Boolean = False
    ' current timeout value
    Private _curTimeout As Integer = 15
    ' settings file
    Private _filename As String = ApplicationPath & "\settings.ini"
    ' the timer exists screen
    Private _exists As TimerExists = Nothing
    ' ini file object
    Private _curIni As New NorveTec.Ini.File

#End Region

#Region "Form Setup"
    ''' <summary>
    ''' The order matters. The INI must be loaded and applied before the saved modes are restored,
    ''' and the pending-timer overlay goes on last so it covers whichever panel is showing.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' if the file is present in the program directory then load its contents
        If System.IO.File.Exists(_filename) Then
            ' With no file, ReloadIni builds the default sections and writes them out.
            _curIni.LoadFile(_filename)
        End If

        ' reload the INI file
        ReloadIni()

        ' set the state based upon past trends
        If _advanced Then MenuItemAdvanced_Click(Me, System.EventArgs.Empty)
        ' The handler ignores its arguments, so these only satisfy the signature. This runs even
        ' in basic mode, which leaves PanelSetAt enabled behind PanelBasic.
        If _setat Then WP7ButtonExact_Click(Me, New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

        ' see if there is an existing timer on the device
        Dim t As DateTime = ExistingMute4Timer
        ' DateTime.MinValue means either no restore is queued or the user stopped the enumeration
        ' retries.
        If t > DateTime.MinValue Then
            _exists = New TimerExists(t)
            _exists.Dock = DockStyle.Fill
            Me.Controls.Add(_exists)
            _exists.BringToFront()
            ' Both menus stay disabled while the overlay is up, so a second restore cannot be
            ' queued until the pending one is cancelled.
            MenuItemSet.Enabled = False
            MenuItemAdvanced.Enabled = False

            ' set up the events
            AddHandler _exists.CancelClicked, AddressOf Exists_CancelClicked
        End If

        ' set up the date time pickers
        DateTimePickerDate.Value = DateTime.Now
        ' Only the time part of this picker is used. SetMute4Timer combines it with the date
        ' picker's date.
        DateTimePickerTime.Value = DateTime.Now.AddMinutes(30)

        ' set the bounds on the numeric up down
        NumericUpDownMinutes.Maximum = Int32.MaxValue

    End Sub

    ''' <summary>
    ''' Rebuilds _timeouts from the INI. Afterwards the list is never empty, is sorted ascending,
    ''' and contains _curTimeout.
    ''' </summary>
    Private Sub ReloadIni()

        Dim shouldSave As Boolean = False

        _timeouts.Clear()

        ' make sure our settings section is present
        If _curIni.Section("Settings") Is Nothing Then _curIni.AddSection("Settings")

        ' look at settings
        With _curIni.Section("Settings")
            _doVibrate = .BooleanValueNoNull("VibrateIsDefault", True)
            _curTimeout = .IntegerValueNoNull("CurrentTimeout", 15)
            _advanced = .BooleanValueNoNull("Advanced", False)
            _setat = .BooleanValueNoNull("SetAt", False)
        End With

        ' make sure our timeouts section is present
        If _curIni.Section("Timeouts") Is Nothing Then
            _curIni.AddSection("Timeouts")
            ' These defaults are written to the file. The fallback further down is kept in memory
            ' only.
            _curIni.Section("Timeouts").IntegerValue("T1") = 15
            _curIni.Section("Timeouts").IntegerValue("T2") = 30
            _curIni.Section("Timeouts").IntegerValue("T3") = 60
            _curIni.Section("Timeouts").IntegerValue("T4") = 120
            _curIni.Section("Timeouts").IntegerValue("T5") = 180
            shouldSave = True
        End If
        
        ' look at timeout values
        With _curIni.Section("Timeouts")

            Dim val As Integer
            ' Values that are zero, negative or not integers come back as 0 and are dropped.
            ' Duplicates are kept but do no harm when cycling.
            For Each key As String In .Keys

                ' get the integer value associated with the key
                val = .IntegerValueNoNull(key, 0)

                ' if it's legit then add it
                If val > 0 Then _timeouts.Add(val)

            Next key
        End With

        ' always make sure we have values; we can't leave timeouts empty.  We
        ' also want to ensure the timeout list is sorted ascending when it's done.
        If _timeouts.Count <= 0 Then
            _timeouts.Add(15)
            _timeouts.Add(30)
            _timeouts.Add(60)
            _timeouts.Add(120)
            _timeouts.Add(180)
        End If
        ' WP7ButtonTime_MouseDown relies on ascending order to step to the next larger span.
        _timeouts.Sort()

        ' set the timeout value to the lowest available
        If _timeouts.Contains(_curTimeout) = False Then
            ' Example: with presets 15, 30 and 60 and a saved timeout of 45, this resets to 15 and
            ' saves it.
            _curTimeout = _timeouts(0)
            _curIni.Section("Settings").IntegerValue("CurrentTimeout") = _curTimeout
            shouldSave = True
        End If

        ' set the text on the WP7 Buttons
        SetWP7ButtonProfileText()
        ' This must run after _curTimeout is validated, because it also copies the value into
        ' NumericUpDownMinutes.
        SetWP7ButtonTimeoutText()

        ' save it
        If shouldSave Then SaveIni()

    End Sub

    Private Sub MenuItemSet_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) _
                              Handles MenuItemSet.Click
        ' set the timer
        If SetMute4Timer() Then

            ' set the appropriate profile
            If _doVibrate Then
                ' The profile changes only after SetMute4Timer returns True. A rejected past time
                ' leaves the ringer and the form untouched.
                SetProfileVibrate()
            Else
                SetProfileMuted()
            End If

            ' set the values in the ini file
            _curIni.Section("Settings").Add("VibrateIsDefault", _doVibrate)
            _curIni.Section("Settings").Add("CurrentTimeout", _curTimeout)
            _curIni.Section("Settings").Add("Advanced", _advanced)
            _curIni.Section("Settings").Add("SetAt", _setat)

            ' save the settings
            SaveIni()

            ' close the form
            Me.Close()
        End If
    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles MenuItemCancel.Click
        Me.Close()
    End Sub

    Private Sub WP7ButtonProfile_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WP7ButtonProfile.MouseDown, WP7ButtonProfile2.MouseDown
        ' toggle do vibrate
        _doVibrate = Not _doVibrate
        ' set the text on the WP7 button
        SetWP7ButtonProfileText()
    End Sub

    Private Sub WP7ButtonTime_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WP7ButtonTime.MouseDown
        ' Cycles through the presets. With 15, 30, 60, 120 and 180: 60 goes to 120, and 180 wraps
        ' to 15. A value that isn't in the list goes to the next larger one.
        If _timeouts IsNot Nothing AndAlso _timeouts.Count > 0 Then
            ' cache the current timeout value
            Dim original As Integer = _curTimeout
            ' look for the first available time thats larger than our current time
            For Each time As Integer In _timeouts
                If time > _curTimeout Then
                    _curTimeout = time
                    Exit For
                End If
            Next
            ' if nothing was found then use the first available time
            If original = _curTimeout Then _curTimeout = _timeouts(0)
            ' set the text on the WP7 button
            SetWP7ButtonTimeoutText()
        End If
    End Sub

    Private Sub SetWP7ButtonProfileText()
        If _doVibrate Then
            WP7ButtonProfile.Text = "Vibrate"
            WP7ButtonProfile2.Text = "Vibrate"
        Else
            WP7ButtonProfile.Text = "Silent"
            WP7ButtonProfile2.Text = "Silent"
        End If
    End Sub

    ''' <summary>
    ''' Example: 135 minutes gives "2 hours 15 minutes". 60 gives "1 hour " and 1 gives "1 minute";
    ''' a zero part is left out.
    ''' </summary>
    Private Sub SetWP7ButtonTimeoutText()

        ' convert minutes to hours and minutes
        Dim hours As Integer = Math.Floor(_curTimeout / 60)
        ' Math.Floor works on the floating-point result of "/", and the result is narrowed back to
        ' Integer.
        Dim minutes As Integer = (_curTimeout Mod 60)
        ' base message
        Dim text As String = ""

        ' determine the hours text
        If hours > 1 Then
            text = String.Concat(hours.ToString(), " hours ")
        ElseIf hours = 1 Then
            text = String.Concat(hours.ToString(), " hour ")
        End If

        ' determine the minutes text
        If minutes > 1 Then
            text = String.Concat(text, minutes.ToString(), " minutes")
        ElseIf minutes = 1 Then
            text = String.Concat(text, minutes.ToString(), " minute")
        End If

        ' set the text on the custom button control
        WP7ButtonTime.Text = text

        ' set numeric up down value
        NumericUpDownMinutes.Value = _curTimeout
    End Sub

#End Region

#Region "Timer And Notification Definitions and Maintenance"
    Private ReadOnly Property ApplicationPath() As String
        Get
            ' CodeBase is a file: URI on the full framework and Mono, and its LocalPath a plain file
            ' path, so this gives the program's folder.
            Return System.IO.Path.GetDirectoryName(New Uri([Assembly].GetExecutingAssembly().GetName().CodeBase).LocalPath)
        End Get
    End Property

    Private Sub Exists_CancelClicked()
        ' On failure the overlay and the disabled menus stay as they are, and the profile is not
        ' restored.
        If _exists IsNot Nothing AndAlso DeleteAllMute4Timers() Then
            ' remove the controls from the form
            Me.Controls.Remove(_exists)
            MenuItemSet.Enabled = True
            MenuItemAdvanced.Enabled = True
            ' remove the handler and release the object
            RemoveHandler _exists.CancelClicked, AddressOf Exists_CancelClicked
            _exists = Nothing
            ' set the standard profile
            SetProfileNormal()
        End If
    End Sub

    ''' <summary>
    ''' Returns the start time of the first queued notification whose application is
    ''' SetNormalProfilePath, compared case-insensitively.
    ''' </summary>
    Private ReadOnly Property ExistingMute4Timer() As DateTime
        Get
            Dim done As Boolean = True
            Dim errorCount As Integer = 0
            While done
                Try
                    For Each notificationHandle As Integer In OpenNETCF.WindowsCE.Notification.Notify.GetUserNotificationHandles()
                        Dim notificationTrigger As OpenNETCF.WindowsCE.Notification.UserNotificationTrigger = _
                            OpenNETCF.WindowsCE.Notification.Notify.GetUserNotification( _
                            notificationHandle).UserNotificationTrigger
                        ' app must be set in order for match to be made
                        If notificationTrigger.Application IsNot Nothing Then
                            ' is it mute4?
                            If String.Compare(notificationTrigger.Application, SetNormalProfilePath, True) = 0 Then
                                Return notificationTrigger.StartTime
                            End If
                        End If
                    Next

                    ' If we're here the work was successful
                    done = False
                Catch ex As Exception
                    ' record the error
                    errorCount += 1

                    ' if we have tried up to a certain number of times then ask the user
                    ' what should be done.
                    If errorCount > 20 Then
                        ' Reached after 21 consecutive failures at roughly 150 ms apart. Answering
                        ' Yes starts another round of 20 retries.
                        If MessageBox.Show("Mute4 is unable to enumerate the Notification Queue.  You may need to soft reset your device before running Mute4 again.  This is not a normal condition and can indicate instability in the OS.  Try again?", "Mute4", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                            ' reset the count back to 0 if the user wants to try again
                            errorCount = 0
                        Else
                            ' user wants to quit
                            Return DateTime.MinValue
                        End If
                        ' quick handle events
                        Application.DoEvents()
                    Else
                        ' give it some time to catch up
                        Threading.Thread.Sleep(150)
                    End If
                End Try
            End While
            Return DateTime.MinValue
        End Get
    End Property

    ''' <summary>
    ''' Precondition: _exists is not Nothing, since it is used before and after the loop.
    ''' </summary>
    Private Function DeleteAllMute4Timers() As Boolean

        ' disable the cancel button
        _exists.CancelButtonEnabled = False
        ' Lets the disabled button repaint before the loop may block the UI thread with sleeps.
        Application.DoEvents()

        Dim done As Boolean = True
        Dim errorCount As Integer = 0
        While done
            Try
                ' Handles are collected first and cleared afterwards, so the queue is not changed
                ' while it is being enumerated. A retry enumerates again, so handles already
                ' cleared are not retried.
                Dim handleList As New List(Of Integer)
                ' search for mute4 notifications and add them to the list for clearing
                For Each notificationHandle As Integer In OpenNETCF.WindowsCE.Notification.Notify.GetUserNotificationHandles()
                    Dim notificationTrigger As OpenNETCF.WindowsCE.Notification.UserNotificationTrigger = _
                        OpenNETCF.WindowsCE.Notification.Notify.GetUserNotification( _
                        notificationHandle).UserNotificationTrigger
                    ' app must be set in order for match to be made
                    If notificationTrigger.Application IsNot Nothing Then
                        ' is it mute4?
                        If String.Compare(notificationTrigger.Application, SetNormalProfilePath, True) = 0 Then
                            handleList.Add(notificationHandle)
                        End If
                    End If
                Next

                ' clear all muter timers
                For Each handle As Integer In handleList
                    OpenNETCF.WindowsCE.Notification.Notify.ClearUserNotification(handle)
                Next

                ' If we're here the work was successful
                done = False
            Catch ex As Exception
                ' record the error
                errorCount += 1

                ' if we have tried up to a certain number of times then ask the user
                ' what should be done.
                If errorCount > 20 Then
                    If MessageBox.Show("Mute4 is unable to clear itself from the Notification Queue.  You may need to soft reset your device before running Mute4 again.  This is not a normal condition and can indicate instability in the OS.  Try again?", "Mute4", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        ' reset the count back to 0 if the user wants to try again
                        errorCount = 0
                    Else
                        ' user wants to quit
                        _exists.CancelButtonEnabled = True
                        Return False
                    End If
                    ' quick handle events
                    Application.DoEvents()
                Else
                    ' give it some time to catch up
                    Threading.Thread.Sleep(150)
                End If
            End Try
        End While

        Return True

    End Function

    Private ReadOnly Property SetNormalProfilePath() As String
        Get
            ' Static keeps the first computed path for this instance. The same string must be used
            ' for scheduling and for matching, or existing restores are not found.
            Static res As String = ApplicationPath & "\SetNormalProfile.exe"
            Return res
        End Get
    End Property

    Private Function SetMute4Timer() As Boolean
        ' PanelBasic has to be tested first, because PanelSetAt can be enabled while hidden behind
        ' the basic panel.
        If PanelBasic.Enabled Then
            ' set a certain number of minutes in the future
            OpenNETCF.WindowsCE.Notification.Notify.RunAppAtTime(SetNormalProfilePath, DateTime.Now.AddMinutes(_curTimeout))
        ElseIf PanelSetAt.Enabled Then
            ' set a specific time in the future based on user setting
            Dim dt As DateTime = New DateTime( _
                                  year:=DateTimePickerDate.Value.Year, _
                                  month:=DateTimePickerDate.Value.Month, _
                                  day:=DateTimePickerDate.Value.Day, _
                                  hour:=DateTimePickerTime.Value.Hour, _
                                  minute:=DateTimePickerTime.Value.Minute, _
                                  second:=DateTimePickerTime.Value.Second)
            ' ensure the time is in the future
            If dt > DateTime.Now Then
                ' Seconds come from the time picker and milliseconds are dropped. Example: date
                ' 3/4 with time 18:30:00 gives 3/4 18:30:00.
                OpenNETCF.WindowsCE.Notification.Notify.RunAppAtTime(SetNormalProfilePath, dt)
            Else
                MessageBox.Show("The time being set is in the past.  The timeout value must be in the future.", "Mute4", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ' Returning False keeps the form open and the profile unchanged.
                Return False
            End If
        Else
            ' set a specific number of minutes based on user setting
            OpenNETCF.WindowsCE.Notification.Notify.RunAppAtTime(SetNormalProfilePath, DateTime.Now.AddMinutes(Convert.ToDouble(NumericUpDownMinutes.Value)))
        End If
        Return True
    End Function

#End Region

#Region "Advanced Menu Handlers"
    Private Sub LinkLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click, LinkLabel2.Click
        If MessageBox.Show("Would you like to visit the project home page in the default browser on your device?", "Mute4", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            System.Diagnostics.Process.Start("http://forum.example/showthread.php?p=1000", "")
        End If
    End Sub


    Private Sub MenuItemAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemAdvanced.Click
        ' The mode is taken from PanelBasic.Enabled, not from _advanced. _advanced only records
        ' the mode for saving.
        If PanelBasic.Enabled Then
            ' set the mode to advanced so the proper panel is chosen on return
            MenuItemAdvanced.Text = "Basic"
            ' enable and show advanced panel on top of the basic panel
            PanelAdvanced.Enabled = True
            PanelAdvanced.Visible = True
            PanelAdvanced.BringToFront()
            ' disable the basic panel
            PanelBasic.Enabled = False
            PanelBasic.Visible = False
            ' set the advanced value for saving on closing
            _advanced = True
        Else
            ' set the proper text on the menu item
            MenuItemAdvanced.Text = "Advanced"
            ' enable and show basic panel after advanced panel is disabled
            PanelBasic.Enabled = True
            PanelBasic.Visible = True
            PanelBasic.BringToFront()
            ' disable the advanced panel
            PanelAdvanced.Enabled = False
            PanelAdvanced.Visible = False
            ' set the advanced value for saving on closing
            _advanced = False
        End If
    End Sub

    Private Sub MenuItemSettings_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) _
                               Handles MenuItemSettings.Click
        ' set up the setings object
        Dim s As New Settings
        ' push our current ini data into it
        s.SetIni(_curIni)
        ' the modes on screen, which ReloadIni would replace with the saved ones
        Dim advanced As Boolean = _advanced
        Dim setat As Boolean = _setat
        ' show it modally
        If s.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveIni()
            ' ReloadIni rebuilds the preset list from the edited settings. It may reset the
            ' current timeout and save again.
            ReloadIni()
            _advanced = advanced
            _setat = setat
        End If
    End Sub


    Private Sub SaveIni()
        ' reset the read only variable so it can be read later
        With New IO.FileInfo(_filename)
            ' Clears attributes such as read-only so that Save can overwrite the file.
            If .Exists Then .Attributes = IO.FileAttributes.Normal
        End With

        ' save the file
        _curIni.Save(_filename, True)

    End Sub

    ''' <summary>
    ''' The mouse arguments are not used, which is why the constructor can call this with synthetic
    ''' ones.
    ''' </summary>
    Private Sub WP7ButtonExact_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WP7ButtonExact.MouseDown
        PanelSetAt.Enabled = True
        PanelSetAt.Visible = True
        PanelSetAt.BringToFront()
        PanelSetTo.Enabled = False
        PanelSetTo.Visible = False
        _setat = True
    End Sub

    Private Sub WP7ButtonToggleAt_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WP7ButtonToggleAt.MouseDown
        PanelSetTo.Enabled = True
        PanelSetTo.Visible = True
        PanelSetTo.BringToFront()
        PanelSetAt.Enabled = False
        PanelSetAt.Visible = False
        _setat = False
    End Sub

#End Region

End Class
