' Dialog that edits the list of timeout values kept in the "Timeouts" section of an INI file.
' SetIni must be called first: it stores the INI object, which the OK handler later writes to. It
' also fills the list box with the stored positive values, sorted ascending. Add and Remove keep
' the list sorted and free of repeats, and never let it become empty. OK rewrites the section as
' keys T0, T1 and so on; Cancel closes without touching the INI.
Option Strict On
Option Explicit On

Public Class Settings
    Private _curIni As NorveTec.Ini.File = Nothing

    Public Sub New()
        Me.InitializeComponent()

        ' The upper bound is raised to Integer.MaxValue so that any value entered still fits the
        ' Convert.ToInt32 call in the Add handler.
        Me.NumericUpDownNewTime.Maximum = Integer.MaxValue

    End Sub

    Public Sub SetIni(ByRef curIni As NorveTec.Ini.File)
        Dim keyName As String
        Dim timeout As Integer
        Dim timeouts As New List(Of Integer)


        _curIni = curIni
        If Not _curIni.Section("Timeouts") Is Nothing Then
            Dim timeSec As NorveTec.Ini.Section = _curIni.Section("Timeouts")

            For Each keyName In timeSec.Keys
                timeout = timeSec.IntegerValueNoNull(keyName, 0)
                ' Zero and negative values are skipped, so a section holding only such keys counts
                ' as empty.
                If timeout > 0 Then
                    timeouts.Add(timeout)
                End If
            Next
            timeSec = Nothing

        End If

        ' With nothing usable stored, the list falls back to 15, 30, 60, 120 and 180.
        If timeouts.Count <= 0 Then
            timeouts.Add(15)
            timeouts.Add(30)
            timeouts.Add(60)
            timeouts.Add(120)
            timeouts.Add(180)
        End If

        ' Ascending order is needed because AddValueToListbox inserts before the first larger
        ' entry.
        timeouts.Sort()

        Dim o As Integer
        For Each o In timeouts
            Me.ListBoxTimeouts.Items.Add(o.ToString)
        Next


    End Sub

    Private Sub MenuItemCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MenuItemOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemOK.Click
        Dim i As Integer
        Dim c As Integer = 0

        ' The section is dropped and recreated so that no old keys remain once the list has
        ' shrunk.
        If Not _curIni.Section("Timeouts") Is Nothing Then
            _curIni.RemoveSection("Timeouts")
        End If

        _curIni.AddSection("Timeouts")

        For i = 0 To Me.ListBoxTimeouts.Items.Count - 1
            Try
                ' An item that does not parse is skipped and c does not advance, so the keys stay
                ' contiguous; items "15", "x", "30" give T0=15 and T1=30.
                Dim o As Integer = Integer.Parse(Me.ListBoxTimeouts.Items(i).ToString)
                _curIni.Section("Timeouts").IntegerValue("T" & c.ToString) = o
                c = c + 1

            Catch ex As Exception
            End Try

        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub NumericUpDownNewTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownNewTime.ValueChanged
        If Me.NumericUpDownNewTime.Value > 0 Then
            Me.WP7ButtonAdd.Enabled = True
        Else
            Me.WP7ButtonAdd.Enabled = False
        End If
    End Sub

    Private Sub ListBoxTimeouts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxTimeouts.SelectedIndexChanged
        ' Remove is enabled only while more than one item exists, which keeps at least one timeout
        ' in the list.
        If Me.ListBoxTimeouts.Items.Count > 1 AndAlso Me.ListBoxTimeouts.SelectedIndex >= 0 Then
            Me.WP7ButtonRemove.Enabled = True
        Else
            Me.WP7ButtonRemove.Enabled = False
        End If
    End Sub

    Private Sub WP7ButtonAdd_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WP7ButtonAdd.MouseDown
        If Me.NumericUpDownNewTime.Value > 0 Then
            AddValueToListbox(Convert.ToInt32(Me.NumericUpDownNewTime.Value))
            ' Resetting to 0 fires ValueChanged, which disables Add until a new positive value is
            ' entered.
            Me.NumericUpDownNewTime.Value = 0

        End If
    End Sub

    Private Sub WP7ButtonRemove_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WP7ButtonRemove.MouseDown
        If Me.ListBoxTimeouts.Items.Count > 1 AndAlso Me.ListBoxTimeouts.SelectedIndex >= 0 Then
            Me.ListBoxTimeouts.Items.RemoveAt(Me.ListBoxTimeouts.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Walks the sorted list: an equal entry means the value is already present, and the first
    ''' larger entry gets the value inserted before it. For example, adding 45 to 15, 30, 60 inserts
    ''' at index 2. Entries that fail to parse are noted and removed afterwards.
    ''' </summary>
    Private Sub AddValueToListbox(ByVal value As Integer)
        Dim i As Integer
        Dim addItem As Boolean
        Dim removeItems As New System.Collections.Generic.List(Of Integer)

        addItem = False
        For i = 0 To Me.ListBoxTimeouts.Items.Count - 1
            Try
                Dim j As Integer = Integer.Parse(Me.ListBoxTimeouts.Items(i).ToString)
                If value = j Then
                    addItem = True
                    Exit For
                ElseIf value < j Then
                    Me.ListBoxTimeouts.Items.Insert(i, value)
                    addItem = True
                    Exit For
                End If
            Catch ex As Exception
                removeItems.Add(i)
            End Try
        Next

        Dim x As Integer

        For Each x In removeItems
            Me.ListBoxTimeouts.Items.RemoveAt(x)
        Next


        ' The value was larger than every entry, so it is appended at the end.
        If addItem = False Then
            Me.ListBoxTimeouts.Items.Add(value)
        End If

    End Sub

End Class
