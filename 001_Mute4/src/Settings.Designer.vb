Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Settings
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItemOK = New System.Windows.Forms.MenuItem
        Me.MenuItemCancel = New System.Windows.Forms.MenuItem
        Me.ListBoxTimeouts = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.NumericUpDownNewTime = New System.Windows.Forms.NumericUpDown
        Me.WP7ButtonRemove = New Mute4.WP7Button
        Me.WP7ButtonAdd = New Mute4.WP7Button
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItemOK)
        Me.mainMenu1.MenuItems.Add(Me.MenuItemCancel)
        '
        'MenuItemOK
        '
        Me.MenuItemOK.Text = "OK"
        '
        'MenuItemCancel
        '
        Me.MenuItemCancel.Text = "Cancel"
        '
        'ListBoxTimeouts
        '
        Me.ListBoxTimeouts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.ListBoxTimeouts.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.ListBoxTimeouts.Location = New System.Drawing.Point(0, 32)
        Me.ListBoxTimeouts.Name = "ListBoxTimeouts"
        Me.ListBoxTimeouts.Size = New System.Drawing.Size(240, 154)
        Me.ListBoxTimeouts.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 29)
        Me.Label1.Text = "Timeouts (minutes):"
        '
        'NumericUpDownNewTime
        '
        Me.NumericUpDownNewTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NumericUpDownNewTime.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.NumericUpDownNewTime.Location = New System.Drawing.Point(3, 196)
        Me.NumericUpDownNewTime.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDownNewTime.Name = "NumericUpDownNewTime"
        Me.NumericUpDownNewTime.Size = New System.Drawing.Size(234, 27)
        Me.NumericUpDownNewTime.TabIndex = 1
        '
        'WP7ButtonRemove
        '
        Me.WP7ButtonRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WP7ButtonRemove.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonRemove.Enabled = False
        Me.WP7ButtonRemove.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonRemove.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonRemove.Location = New System.Drawing.Point(123, 229)
        Me.WP7ButtonRemove.Name = "WP7ButtonRemove"
        Me.WP7ButtonRemove.Size = New System.Drawing.Size(114, 36)
        Me.WP7ButtonRemove.TabIndex = 3
        Me.WP7ButtonRemove.Text = "Remove"
        '
        'WP7ButtonAdd
        '
        Me.WP7ButtonAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.WP7ButtonAdd.BackColor = System.Drawing.Color.Black
        Me.WP7ButtonAdd.Enabled = False
        Me.WP7ButtonAdd.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.WP7ButtonAdd.ForeColor = System.Drawing.Color.White
        Me.WP7ButtonAdd.Location = New System.Drawing.Point(3, 229)
        Me.WP7ButtonAdd.Name = "WP7ButtonAdd"
        Me.WP7ButtonAdd.Size = New System.Drawing.Size(114, 36)
        Me.WP7ButtonAdd.TabIndex = 2
        Me.WP7ButtonAdd.Text = "Add"
        '
        'Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.NumericUpDownNewTime)
        Me.Controls.Add(Me.WP7ButtonRemove)
        Me.Controls.Add(Me.WP7ButtonAdd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListBoxTimeouts)
        Me.ForeColor = System.Drawing.Color.White
        Me.Menu = Me.mainMenu1
        Me.Name = "Settings"
        Me.Text = "Mute4 Settings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItemOK As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCancel As System.Windows.Forms.MenuItem
    Friend WithEvents ListBoxTimeouts As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WP7ButtonAdd As Mute4.WP7Button
    Friend WithEvents WP7ButtonRemove As Mute4.WP7Button
    Friend WithEvents NumericUpDownNewTime As System.Windows.Forms.NumericUpDown
End Class
