Option Strict On
Option Explicit On

Public Class WP7Button
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Public field; assigning it directly skips the repaint that the InactiveForeColor setter
    ''' does.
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

    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        Me.Invalidate()
        MyBase.OnEnabledChanged(e)
    End Sub

    ''' <summary>
    ''' Left empty so the background is not erased before painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

End Class
