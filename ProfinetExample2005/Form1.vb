''' <summary>
''' A Windows form that drives the Profinet1 component: buttons flip its display flags, load and
''' save its settings, read and write its connection parameters and start or stop its connection.
''' The tag list from TagList_ fills DataGridView1 one row per tag, and the distinct first-column
''' values fill ComboBox1, which reads and writes GroupCycle_. Component events find their row by
''' TagId and update it, while Connected_ enables or disables the buttons. The fields row and col
''' carry the current cell from CurrentCellChanged to CellEndEdit, which sends edits back through
''' Value_. Connecting runs Button24: the tag table is checked, the grid is reloaded, and only then
''' is Connect_ set.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Holds the row index of the current cell. CellEndEdit reads this and col instead of its own
    ''' event arguments, so both always describe the cell most recently made current.
    ''' </summary>
    Dim row As Integer
    Dim col As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Each click inverts the flag, so two clicks restore the original state; the buttons below
        ' use the same toggle.
        If Profinet1.FileMenu_ = False Then
            Profinet1.FileMenu_ = True
        Else
            Profinet1.FileMenu_ = False
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If Profinet1.ConnectButton_ = False Then
            Profinet1.ConnectButton_ = True
        Else
            Profinet1.ConnectButton_ = False
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If Profinet1.ToolStrip_ = False Then
            Profinet1.ToolStrip_ = True
        Else
            Profinet1.ToolStrip_ = False
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If Profinet1.StatusStrip_ = False Then
            Profinet1.StatusStrip_ = True
        Else
            Profinet1.StatusStrip_ = False
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click


        If Profinet1.TreeviewMenu_ = False Then
            Profinet1.TreeviewMenu_ = True
        Else
            Profinet1.TreeviewMenu_ = False
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If Profinet1.DataGridMenu_ = False Then
            Profinet1.DataGridMenu_ = True
        Else
            Profinet1.DataGridMenu_ = False
        End If

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        ' Settings are loaded only when the dialog returns OK; cancelling leaves the component
        ' unchanged.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Profinet1.LoadSettings_ = OpenFileDialog1.FileName()

        End If

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click


        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then

            Profinet1.SaveSettings_(SaveFileDialog1.FileName())

        End If

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        MsgBox(Profinet1.FileName_)

    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If Profinet1.AutoStart_ = False Then
            Profinet1.AutoStart_ = True
            ' The caption names the action the next click will perform, not the current state.
            Button10.Text = "AutoStart Disable"
        Else
            Profinet1.AutoStart_ = False
            Button10.Text = "AutoStart Enable"
        End If

    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        TextBox1.Text = Profinet1.Connection_

    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click

        TextBox5.Text = Profinet1.PollInterval_

    End Sub


    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click

        ' IsNumeric must run first because the comparisons below convert the text to a number
        ' implicitly and would throw on text like "abc". Values must be above 9 and at most 10000:
        ' "9" is ignored and "10" is accepted. Any rejected value is dropped without a message.
        If IsNumeric(TextBox5.Text) = True Then

            If TextBox5.Text > 9 And TextBox5.Text <= 10000 Then
                Profinet1.PollInterval_ = CType(TextBox5.Text, UInt16)
            End If

        End If

    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        TextBox2.Text = Profinet1.PlcName_

    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        Profinet1.PlcName_ = TextBox2.Text

    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        TextBox3.Text = Profinet1.PlcIpAddress__
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Profinet1.PlcIpAddress__ = TextBox3.Text
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        TextBox4.Text = Profinet1.PlcPortAddress_

    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click


        If IsNumeric(TextBox4.Text) = True Then

            ' The range 0 to 65535 is exactly what UShort holds, so the conversion below cannot
            ' overflow; "-1" or "70000" is silently ignored.
            If TextBox4.Text >= 0 And TextBox4.Text <= 65535 Then
                Profinet1.PlcPortAddress_ = CType(TextBox4.Text, UShort)
            End If

        End If


    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click

        Try

            Dim arry_ As Array = Profinet1.TagList_()

            DataGridView1.Rows.Clear()
            ComboBox1.Items.Clear()

            ' The tag array has 8 entries per tag in its first dimension, so Length / 8 is the tag
            ' count. For example, 3 tags give Length 24 and x runs 0 to 2. Grid row x is tag x,
            ' which the TagId events and Value_(row) rely on.
            For x As Integer = 0 To arry_.Length / 8 - 1
                DataGridView1.Rows.Add(arry_(1, x), arry_(2, x), arry_(3, x), arry_(4, x), arry_(5, x), arry_(6, x))
            Next

            ' Set to 1 when the current row's first cell already appears in the combo, and reset
            ' after each row. Together these steps add distinct values in order of first
            ' appearance: rows A, B, A give items A, B.
            Dim find_ As Integer

            For j As Integer = 0 To DataGridView1.RowCount - 1
                For i As Integer = 0 To ComboBox1.Items.Count - 1
                    If DataGridView1.Rows(j).Cells(0).Value = ComboBox1.Items(i).ToString Then
                        find_ = 1
                        Exit For
                    End If
                Next
                If find_ = 0 Then
                    ComboBox1.Items.Add(DataGridView1.Rows(j).Cells(0).Value)
                End If
                find_ = 0
            Next

        Catch Ex As Exception

            ' Any failure from TagList_ or from filling the grid is only reported. Because the
            ' grid and combo were cleared first, they may be left partly filled.
            MsgBox(Ex.Message)

        End Try

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' Clearing the combo in Button26 sets SelectedIndex to -1 and raises this event; the guard
        ' keeps GroupCycle_ from being read with no item.
        If ComboBox1.SelectedIndex < 0 Then Exit Sub

        TextBox8.Text = Profinet1.GroupCycle_(Me.ComboBox1.SelectedItem)

    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click

        If IsNumeric(TextBox8.Text) = True Then

            ' Only values from 1 to 100 are accepted: "0" and "101" are ignored without a message.
            If TextBox8.Text > 0 And TextBox8.Text <= 100 Then
                Profinet1.GroupCycle_(Me.ComboBox1.SelectedItem) = TextBox8.Text
            End If

        End If

    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click

        ' A False result from TagListErr_ is treated as a bad tag table and blocks connecting.
        ' Otherwise the grid is rebuilt before Connect_ is set, so row indices match tag ids when
        ' the first events arrive.
        If Profinet1.TagListErr_() = False Then

            MsgBox("Tag table found error!")

        Else

            Button26.PerformClick()

            Profinet1.Connect_ = True

        End If

    End Sub

    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click

        ' Buttons are not changed here; they change when the component raises Connected_.
        Profinet1.Connect_ = False

    End Sub

    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged

        ' Y is the row and X the column; both are -1 when the grid has no current cell.
        row = DataGridView1.CurrentCellAddress.Y
        col = DataGridView1.CurrentCellAddress.X

    End Sub

    Private Sub DataGridView1_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        ' Only edits in column 6 are sent. The row index serves as the tag index, which holds
        ' because Button26 adds tags in order.
        If col = 6 Then
            Profinet1.Value_(row) = DataGridView1.Rows(row).Cells(6).Value
        End If

    End Sub

    Private Sub Profinet1_Connected_(ByVal sender As Object, ByVal Status As Boolean) Handles Profinet1.Connected_

        ' Assigning the Boolean to Text shows "True" or "False".
        TextBox1.Text = Status

        ' While disconnected, every settings and tag-list button is enabled and Button25 is
        ' disabled. While connected, the reverse holds, so settings cannot change during a
        ' connection and Button25 is the only way to disconnect.
        If Status = False Then

            Button7.Enabled = True
            Button8.Enabled = True
            Button12.Enabled = True
            Button13.Enabled = True
            Button14.Enabled = True
            Button15.Enabled = True
            Button16.Enabled = True
            Button17.Enabled = True
            Button18.Enabled = True
            Button19.Enabled = True
            Button24.Enabled = True
            Button25.Enabled = False
            Button26.Enabled = True

        Else

            Button7.Enabled = False
            Button8.Enabled = False
            Button12.Enabled = False
            Button13.Enabled = False
            Button14.Enabled = False
            Button15.Enabled = False
            Button16.Enabled = False
            Button17.Enabled = False
            Button18.Enabled = False
            Button19.Enabled = False
            Button24.Enabled = False
            Button25.Enabled = True
            Button26.Enabled = False

        End If

    End Sub

    Private Sub Profinet1_TimeOut_(ByVal sender As Object) Handles Profinet1.TimeOut_

        ' A timeout is only reported; the connection and button states are left as they are.
        MsgBox("Timeout")

    End Sub

    Private Sub Profinet1_GenericErr_(ByVal sender As Object, ByVal Message As String) Handles Profinet1.GenericErr_

        MsgBox(Message)

    End Sub

    Private Sub Profinet1_ReadErr_(ByVal sender As Object, ByVal TagId As UInteger) Handles Profinet1.ReadErr_

        ' TagId is unsigned and is compared against RowCount - 1 as a wider signed value. With an
        ' empty grid the limit is -1, so every id exits; with 3 rows, ids 3 and above exit. This
        ' skips events for tags that have no row.
        If TagId > DataGridView1.RowCount - 1 Then Exit Sub

        ' A Salmon row marks a failed tag. ReadValue_ clears it to White on the next successful
        ' read of that tag.
        DataGridView1.Rows(TagId).DefaultCellStyle().BackColor = Color.Salmon

    End Sub

    Private Sub Profinet1_SetErr_(ByVal sender As Object, ByVal TagId As UInteger) Handles Profinet1.SetErr_

        If TagId > DataGridView1.RowCount - 1 Then Exit Sub

        DataGridView1.Rows(TagId).DefaultCellStyle().BackColor = Color.Salmon

    End Sub

    Private Sub Profinet1_ReadValue_(ByVal sender As Object, ByVal TagId As UInteger, ByVal Value As String) Handles Profinet1.ReadValue_

        If TagId > DataGridView1.RowCount - 1 Then Exit Sub

        ' The read value goes into the sixth cell of the tag's row.
        DataGridView1.Rows(TagId).Cells(5).Value() = Value

        ' Only Salmon rows are reset, so any other row colour is kept; an error marked by SetErr_
        ' is also cleared by the next good read.
        If DataGridView1.Rows(TagId).DefaultCellStyle().BackColor = Color.Salmon Then
            DataGridView1.Rows(TagId).DefaultCellStyle().BackColor = Color.White
        End If

    End Sub

End Class
