Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimerExists
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.WP7Button1 = New Mute4.WP7Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(241, 84)
        Me.Label1.Text = "The normal phone profile will be restored at the scheduled time."
        '
        'WP7Button1
        '
        Me.WP7Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WP7Button1.BackColor = System.Drawing.Color.Black
        Me.WP7Button1.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.WP7Button1.ForeColor = System.Drawing.Color.White
        Me.WP7Button1.Location = New System.Drawing.Point(3, 87)
        Me.WP7Button1.Name = "WP7Button1"
        Me.WP7Button1.Size = New System.Drawing.Size(241, 46)
        Me.WP7Button1.TabIndex = 0
        Me.WP7Button1.Text = "Cancel & restore now"
        '
        'TimerExists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.WP7Button1)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "TimerExists"
        Me.Size = New System.Drawing.Size(247, 233)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WP7Button1 As Mute4.WP7Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
