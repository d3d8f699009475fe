<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItemSet = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItemAdvanced = New System.Windows.Forms.MenuItem
        Me.MenuItemSettings = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItemCancel = New System.Windows.Forms.MenuItem
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.PanelBasic = New System.Windows.Forms.Panel
        Me.PanelAdvanced = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        Me.PanelSetTo = New System.Windows.Forms.Panel
        Me.NumericUpDownMinutes = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.PanelSetAt = New System.Windows.Forms.Panel
        Me.DateTimePickerTime = New System.Windows.Forms.DateTimePicker
        Me.DateTimePickerDate = New System.Windows.Forms.DateTimePicker
        Me.WP7ButtonProfile2 = New Mute4.WP7Button
        Me.WP7ButtonExact = New Mute4.WP7Button
        Me.WP7ButtonToggleAt = New Mute4.WP7Button
        Me.WP7ButtonTime = New Mute4.WP7Button
        Me.WP7ButtonProfile = New Mute4.WP7Button
        Me.PanelBasic.SuspendLayout()
        Me.PanelAdvanced.SuspendLayout()
        Me.PanelSetTo.SuspendLayout()
        Me.PanelSetAt.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(2, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(238, 27)
        Me.Label1.Text = "Which profile?"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(0, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(238, 27)
        Me.Label2.Text = "Restore when?"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItemSet)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItemSet
        '
        Me.MenuItemSet.Text = "Set"
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItemAdvanced)
        Me.MenuItem1.MenuItems.Add(Me.MenuItemSettings)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.MenuItemCancel)
        Me.MenuItem1.Text = "Menu"
        '
        'MenuItemAdvanced
        '
        Me.MenuItemAdvanced.Text = "Advanced"
        '
        'MenuItemSettings
        '
        Me.MenuItemSettings.Text = "Settings"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'MenuItemCancel
        '
        Me.MenuItemCancel.Text = "Close"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.Font = New System.Drawing.Font("Tahoma", 6.5!, System.Drawing.FontStyle.Underline)
        Me.LinkLabel1.ForeColor = System.Drawing.Color.DodgerBlue
        Me.LinkLabel1.Location = New System.Drawing.Point(0, 168)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(240, 20)
        Me.LinkLabel1.TabIndex = 4
        Me.LinkLabel1.Text = "Mute4 is freeware. Click to visit the project website."
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.DimGray
        Me.Label3.Location = New System.Drawing.Point(0, 156)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(240, 12)
        Me.Label3.Text = "Version 3"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelBasic
        '
        Me.PanelBasic.BackColor = System.Drawing.Color.Black
        Me.PanelBasic.Controls.Add(Me.WP7ButtonTime)
        Me.PanelBasic.Controls.Add(Me.WP7ButtonProfile)
        Me.PanelBasic.Controls.Add(Me.Label2)
        Me.PanelBasic.Controls.Add(Me.Label1)
        Me.PanelBasic.Controls.Add(Me.LinkLabel1)
        Me.PanelBasic.Controls.Add(Me.Label3)
        Me.PanelBasic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBasic.Location = New System.Drawing.Point(0, 0)
        Me.PanelBasic.Name = "PanelBasic"
        Me.PanelBasic.Size = New System.Drawing.Size(240, 188)
        '
        'PanelAdvanced
        '
        Me.PanelAdvanced.BackColor = System.Drawing.Color.Black
        Me.PanelAdvanced.Controls.Add(Me.Label6)
        Me.PanelAdvanced.Controls.Add(Me.WP7ButtonProfile2)
        Me.PanelAdvanced.Controls.Add(Me.Label5)
        Me.PanelAdvanced.Controls.Add(Me.LinkLabel2)
        Me.PanelAdvanced.Controls.Add(Me.Label4)
        Me.PanelAdvanced.Controls.Add(Me.PanelSetTo)
        Me.PanelAdvanced.Controls.Add(Me.PanelSetAt)
        Me.PanelAdvanced.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelAdvanced.Enabled = False
        Me.PanelAdvanced.Location = New System.Drawing.Point(0, 0)
        Me.PanelAdvanced.Name = "PanelAdvanced"
        Me.PanelAdvanced.Size = New System.Drawing.Size(240, 188)
        Me.PanelAdvanced.Visible = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(0, 59)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(238, 20)
        Me.Label6.Text = "Restore when?"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(0, 2)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(238, 20)
        Me.Label5.Text = "Which profile?"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.Font = New System.Drawing.Font("Tahoma", 6.5!, System.Drawing.FontStyle.Underline)
        Me.LinkLabel2.ForeColor = System.Drawing.Color.DodgerBlue
        Me.LinkLabel2.Location = New System.Drawing.Point(0, 168)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(240, 20)
        Me.LinkLabel2.TabIndex = 6
        Me.LinkLabel2.Text = "Mute4 is freeware. Click to visit the project website."
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 6.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.DimGray
        Me.Label4.Location = New System.Drawing.Point(0, 156)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(240, 12)
        Me.Label4.Text = "Version 3"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelSetTo
        '
        Me.PanelSetTo.BackColor = System.Drawing.Color.Black
        Me.PanelSetTo.Controls.Add(Me.NumericUpDownMinutes)
        Me.PanelSetTo.Controls.Add(Me.Label7)
        Me.PanelSetTo.Controls.Add(Me.WP7ButtonExact)
        Me.PanelSetTo.Location = New System.Drawing.Point(0, 79)
        Me.PanelSetTo.Name = "PanelSetTo"
        Me.PanelSetTo.Size = New System.Drawing.Size(240, 71)
        '
        'NumericUpDownMinutes
        '
        Me.NumericUpDownMinutes.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.NumericUpDownMinutes.Location = New System.Drawing.Point(3, 3)
        Me.NumericUpDownMinutes.Maximum = New Decimal(New Integer() {9999999, 0, 0, 0})
        Me.NumericUpDownMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownMinutes.Name = "NumericUpDownMinutes"
        Me.NumericUpDownMinutes.Size = New System.Drawing.Size(180, 25)
        Me.NumericUpDownMinutes.TabIndex = 12
        Me.NumericUpDownMinutes.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(179, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 20)
        Me.Label7.Text = "minutes"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PanelSetAt
        '
        Me.PanelSetAt.BackColor = System.Drawing.Color.Black
        Me.PanelSetAt.Controls.Add(Me.DateTimePickerTime)
        Me.PanelSetAt.Controls.Add(Me.WP7ButtonToggleAt)
        Me.PanelSetAt.Controls.Add(Me.DateTimePickerDate)
        Me.PanelSetAt.Enabled = False
        Me.PanelSetAt.Location = New System.Drawing.Point(0, 79)
        Me.PanelSetAt.Name = "PanelSetAt"
        Me.PanelSetAt.Size = New System.Drawing.Size(240, 71)
        '
        'DateTimePickerTime
        '
        Me.DateTimePickerTime.CalendarFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.DateTimePickerTime.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.DateTimePickerTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DateTimePickerTime.Location = New System.Drawing.Point(121, 2)
        Me.DateTimePickerTime.Name = "DateTimePickerTime"
        Me.DateTimePickerTime.Size = New System.Drawing.Size(116, 27)
        Me.DateTimePickerTime.TabIndex = 11
        '
        'DateTimePickerDate
        '
        Me.DateTimePickerDate.CalendarFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.DateTimePickerDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.DateTimePickerDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePickerDate.Location = New System.Drawing.Point(2, 2)
        Me.DateTimePickerDate.Name = "DateTimePickerDate"
        Me.DateTimePickerDate.Size = New System.Drawing.Size(116, 27)
        Me.DateTimePickerDate.TabIndex = 10
        '
        'WP7ButtonProfile2
        '
        Me.WP7ButtonProfile2.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonProfile2.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonProfile2.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonProfile2.Location = New System.Drawing.Point(3, 25)
        Me.WP7ButtonProfile2.Name = "WP7ButtonProfile2"
        Me.WP7ButtonProfile2.Size = New System.Drawing.Size(234, 27)
        Me.WP7ButtonProfile2.TabIndex = 11
        '
        'WP7ButtonExact
        '
        Me.WP7ButtonExact.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonExact.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonExact.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonExact.Location = New System.Drawing.Point(3, 32)
        Me.WP7ButtonExact.Name = "WP7ButtonExact"
        Me.WP7ButtonExact.Size = New System.Drawing.Size(234, 27)
        Me.WP7ButtonExact.TabIndex = 11
        Me.WP7ButtonExact.Text = "Pick exact time"
        '
        'WP7ButtonToggleAt
        '
        Me.WP7ButtonToggleAt.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonToggleAt.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonToggleAt.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonToggleAt.Location = New System.Drawing.Point(3, 32)
        Me.WP7ButtonToggleAt.Name = "WP7ButtonToggleAt"
        Me.WP7ButtonToggleAt.Size = New System.Drawing.Size(234, 27)
        Me.WP7ButtonToggleAt.TabIndex = 11
        Me.WP7ButtonToggleAt.Text = "Pick time span"
        '
        'WP7ButtonTime
        '
        Me.WP7ButtonTime.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonTime.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonTime.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonTime.Location = New System.Drawing.Point(3, 105)
        Me.WP7ButtonTime.Name = "WP7ButtonTime"
        Me.WP7ButtonTime.Size = New System.Drawing.Size(234, 36)
        Me.WP7ButtonTime.TabIndex = 0
        '
        'WP7ButtonProfile
        '
        Me.WP7ButtonProfile.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonProfile.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonProfile.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonProfile.Location = New System.Drawing.Point(3, 32)
        Me.WP7ButtonProfile.Name = "WP7ButtonProfile"
        Me.WP7ButtonProfile.Size = New System.Drawing.Size(234, 36)
        Me.WP7ButtonProfile.TabIndex = 0
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(240, 188)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelBasic)
        Me.Controls.Add(Me.PanelAdvanced)
        Me.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "Mute4"
        Me.PanelBasic.ResumeLayout(False)
        Me.PanelAdvanced.ResumeLayout(False)
        Me.PanelSetTo.ResumeLayout(False)
        Me.PanelSetAt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemSet As System.Windows.Forms.MenuItem
    Friend WithEvents WP7ButtonProfile As WP7Button
    Friend WithEvents WP7ButtonTime As WP7Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCancel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAdvanced As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents PanelBasic As System.Windows.Forms.Panel
    Friend WithEvents PanelAdvanced As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents WP7ButtonProfile2 As WP7Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PanelSetAt As System.Windows.Forms.Panel
    Friend WithEvents DateTimePickerTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents WP7ButtonToggleAt As WP7Button
    Friend WithEvents DateTimePickerDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents PanelSetTo As System.Windows.Forms.Panel
    Friend WithEvents NumericUpDownMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents WP7ButtonExact As WP7Button

End Class
