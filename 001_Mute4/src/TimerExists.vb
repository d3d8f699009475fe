' Panel that tells the user when the normal profile will be restored and raises CancelClicked when
' its button is pressed; the owner handles the cancel.
Option Strict On
Option Explicit On

Public Class TimerExists
    Public Event CancelClicked()

    Public Sub New()
        Me.InitializeComponent()

    End Sub

    Public Sub New(ByVal dt As Date)
        Me.New()
        ' The date is added only when the time is at least 24 hours away, so a time 23 hours ahead
        ' shows only the clock time.
        If dt.Subtract(Date.Now).TotalHours >= 24 Then
            Me.Label1.Text = "The normal profile will be restored at " & dt.ToShortTimeString & " on " & dt.ToShortDateString & "."
        Else
            Me.Label1.Text = "The normal profile will be restored at " & dt.ToShortTimeString & "."
        End If

    End Sub

    Private Sub WP7Button1_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles WP7Button1.MouseDown
        RaiseEvent CancelClicked()

    End Sub

    Public Property CancelButtonEnabled() As Boolean
        Get
            Return Me.WP7Button1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.WP7Button1.Enabled = value
            ' Invalidate forces a repaint so the button shows its new state.
            Me.Invalidate()
        End Set
    End Property

End Class
