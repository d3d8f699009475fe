' Owner-drawn button control. Changing Text, InactiveForeColor or Enabled each calls Invalidate,
' so OnPaint redraws with the matching colour. OnPaint draws the whole face itself: background,
' border and centred text.
Option Strict On
Option Explicit On

Public Class WP7Button
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Grey used for the text and border while the control is disabled; it is also exposed through
    ''' InactiveForeColor.
    ''' </summary>
    <CLSCompliant(False)> _
    Public _grayText As Color = Color.FromArgb(110, 110, 110)

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            Me.Invalidate()
        End Set
    End Property

    Public Property InactiveForeColor() As Color
        Get
            Return _grayText
        End Get
        Set(ByVal value As Color)
            _grayText = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Invalidate is called before the base method raises EnabledChanged, so the repaint reflects
    ''' the new state.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        Me.Invalidate()
        MyBase.OnEnabledChanged(e)
    End Sub

    ''' <summary>
    ''' Left empty because OnPaint fills the whole client rectangle with BackColor itself.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Fills with BackColor and draws a border and the Text centred in Font, in ForeColor, or in
    ''' InactiveForeColor when disabled.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim textColor As Color = If(Me.Enabled, Me.ForeColor, _grayText)
        Using back As New SolidBrush(Me.BackColor), fore As New SolidBrush(textColor), border As New Pen(textColor), format As New StringFormat()
            e.Graphics.FillRectangle(back, Me.ClientRectangle)
            ' Width and height minus one keep the outline inside the control; on a 100 by 40
            ' control the border spans pixels 0 to 99 and 0 to 39.
            e.Graphics.DrawRectangle(border, 0, 0, Me.Width - 1, Me.Height - 1)
            format.Alignment = StringAlignment.Center
            format.LineAlignment = StringAlignment.Center
            e.Graphics.DrawString(Me.Text, Me.Font, fore, New RectangleF(0, 0, Me.Width, Me.Height), format)
        End Using
        MyBase.OnPaint(e)
    End Sub

End Class
