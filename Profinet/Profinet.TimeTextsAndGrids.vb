' Formats PLC time values as text and moves tag rows between a single-group grid (DataGridView1)
' and the full tag grid (DataGridView2). S5Time, TimeOfDay and Time split a millisecond count into
' fields joined by AyracTime. S5Time puts its text in Ret_Sayi and returns a success flag, while
' the other two return the text. A group's rows are those whose DataGridView2 column 1 equals the
' text before the apostrophe in the group name, with DataGridView2 columns 3 to 7 and 13 paired
' with DataGridView1 columns 0 to 5. GroupGetir copies a group out, GroupGotur writes the edited
' grid back in place, and TagDiz reorders DataGridView2 by the tree's child nodes, while copy, cut
' and paste pass rows through the clipboard and CopyTagNameKontrol keeps pasted names unique.
Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns True with the text in Ret_Sayi, or False when the value is above 9990000 ms or any
    ''' step throws; Ret_Sayi is not touched by the range check. The return type is not declared, so
    ''' it is Object.
    ''' </summary>
    Function S5Time(ByVal TotalMiliSec As UInt32)
        'Siemens S5TIME value ranges from S5T#0ms to S5T#2H46M30S0MS (S5T#9990000ms)

        Dim TotalTime As Long
        Dim Hours As Integer, Minutes As Integer, Seconds As Integer

        Try
            If TotalMiliSec > 9990000 Then Return False
            TotalTime = TotalMiliSec
            ' From 999500 ms up, the output is hours, minutes and whole seconds, with the
            ' milliseconds rounded into the seconds and always written as .0.
            If TotalMiliSec > 999499 Then

                ' Dividing with / gives a Double that is rounded (half to even) when stored in an
                ' Integer, so the check below turns it into a floor: 5400000 ms gives 1.5, rounded
                ' to 2, and 2*3600000 > 5400000 drops it to 1.
                Hours = TotalMiliSec / 3600000
                If Hours * 3600000 > TotalMiliSec Then Hours -= 1
                Minutes = (TotalTime - (Hours * 3600000)) / 60000
                If (Minutes * 60000) + (Hours * 3600000) > TotalMiliSec Then Minutes -= 1
                ' Seconds are rounded, not floored: 3723600 ms gives 1 h, 2 min and 3.6 s rounded
                ' to 4, so the text is 1, 2 and 4.0 joined by AyracTime.
                Seconds = (TotalTime - (Minutes * 60000) - (Hours * 3600000)) / 1000
                ' Rounding can reach 60 seconds (59.6 s, for example), so it carries into minutes,
                ' and the next line carries a 60th minute into hours.
                If Seconds > 59 Then Seconds = 0 : Minutes += 1
                If Minutes > 59 Then Minutes = 0 : Hours += 1
                Ret_Sayi = Hours & AyracTime & Minutes & AyracTime & Seconds & ".0"
                Return True
            End If

            ' From 99950 to 999499 ms the hour field is fixed at 0 and the same rounded
            ' whole-second form is used: 150700 ms gives minutes 2.51, rounded to 3 and corrected
            ' to 2, and seconds 30.7 rounded to 31, so the text is 0, 2 and 31.0.
            If TotalMiliSec > 99949 Then
                Ret_Sayi = "0" & AyracTime

                Minutes = TotalMiliSec / 60000
                If (Minutes * 60000) > TotalMiliSec Then Minutes -= 1
                Seconds = (TotalTime - (Minutes * 60000)) / 1000
                If Seconds > 59 Then Seconds = 0 : Minutes += 1
                Ret_Sayi = Ret_Sayi & Minutes & AyracTime & Seconds & ".0"
                Return True
            End If

            ' From 995 to 99949 ms, minutes and seconds are both floored and the leftover
            ' milliseconds are kept as three digits.
            If TotalMiliSec > 994 Then
                Ret_Sayi = "0" & AyracTime

                Minutes = TotalMiliSec / 60000
                If (Minutes * 60000) > TotalMiliSec Then Minutes -= 1
                Seconds = (TotalTime - (Minutes * 60000)) / 1000
                If (Seconds * 1000) + (Minutes * 60000) > TotalMiliSec Then Seconds -= 1
                TotalTime -= (Minutes * 60000) + (Seconds * 1000)
                ' A leftover above 900 ms is rounded up to the next second: 1950 ms floors to 1 s
                ' with 950 left, which becomes 0 with 2 s and is shown as 0, 0 and 2.000, while
                ' 12345 ms stays 12.345.
                If TotalTime > 999 - 99 Then TotalTime = 0 : Seconds += 1
                If Seconds > 59 Then Seconds = 0 : Minutes += 1
                Ret_Sayi = Ret_Sayi & Minutes & AyracTime & Seconds & "." & Format(TotalTime, "000")
                Return True
            End If

            ' Up to 994 ms, the whole value is shown after "0." in three digits.
            Ret_Sayi = "0" & AyracTime & "0" & AyracTime & "0." & Format(TotalTime, "000")
            Return True
        Catch ex As Exception
            ' Any exception in the conversions becomes a False result instead of reaching the
            ' caller.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the text directly. Hours, minutes and seconds are each floored with the same
    ''' round-then-correct step as S5Time, so 45296789 ms gives 12, 34, 56 and 789.
    ''' </summary>
    Function TimeOfDay(ByVal TotalMiliSec As UInt32)
        'Siemens TIME_OF_DAY value ranges from TOD#0ms to TOD#23h59m59s999ms (TOD#86399999ms)

        Dim Hours As Byte, Minutes As Byte, Seconds As Byte, MiliSeconds As Short

        ' Out-of-range input returns a fixed zero text ending in .0, not the three-digit
        ' millisecond form that valid values get, so even midnight (0.000) can be told apart from
        ' it.
        If TotalMiliSec > 86399999 Then
            Return "0" & AyracTime & "0" & AyracTime & "0.0"
        End If

        Hours = TotalMiliSec / 3600000
        If Hours * 3600000 > TotalMiliSec Then Hours -= 1
        Minutes = (TotalMiliSec - (Hours * 3600000)) / 60000
        If (Minutes * 60000) + (Hours * 3600000) > TotalMiliSec Then Minutes -= 1
        Seconds = (TotalMiliSec - (Minutes * 60000) - (Hours * 3600000)) / 1000
        If (Seconds * 1000) + (Minutes * 60000) + (Hours * 3600000) > TotalMiliSec Then Seconds -= 1
        ' What remains after the floored fields are removed is 0 to 999, which fits the Short and
        ' is padded to three digits.
        MiliSeconds = TotalMiliSec - (Seconds * 1000) - (Minutes * 60000) - (Hours * 3600000)

        Return Hours & AyracTime & Minutes & AyracTime & Seconds & "." & Format(MiliSeconds, "000")
    End Function
    ''' <summary>
    ''' Formats a signed duration up to the Int32 range (about 24.8 days), with a day field in front
    ''' of the hours. The sign is taken off before the split and put back as a leading minus.
    ''' </summary>
    Function Time(ByVal TotalMiliSec As Int32) As Object
        '32 bit integer (time in milliseconds)
        Dim Days As Byte, Hours As Byte, Minutes As Byte, Seconds As Byte, MiliSeconds As Short
        Dim SignDigit As Boolean

        ' Working on the magnitude keeps every floor correction valid: -90061001 becomes 90061001
        ' with SignDigit set, giving 1 day, 1 h, 1 min, 1 s and 001 ms, shown with a leading
        ' minus.
        If TotalMiliSec < 0 Then TotalMiliSec = TotalMiliSec * -1 : SignDigit = True

        ' Each field uses the same round-then-correct floor as TimeOfDay, here starting from days
        ' of 86400000 ms.
        Days = TotalMiliSec / 86400000
        If Days * 86400000 > TotalMiliSec Then Days -= 1
        Hours = (TotalMiliSec - (Days * 86400000)) / 3600000
        If (Hours * 3600000) + (Days * 86400000) > TotalMiliSec Then Hours -= 1
        Minutes = (TotalMiliSec - (Hours * 3600000) - (Days * 86400000)) / 60000
        If (Minutes * 60000) + (Hours * 3600000) + (Days * 86400000) > TotalMiliSec Then Minutes -= 1
        Seconds = (TotalMiliSec - (Minutes * 60000) - (Hours * 3600000) - (Days * 86400000)) / 1000
        If (Seconds * 1000) + (Minutes * 60000) + (Hours * 3600000) + (Days * 86400000) > TotalMiliSec Then Seconds -= 1
        MiliSeconds = TotalMiliSec - (Seconds * 1000) - (Minutes * 60000) - (Hours * 3600000) - (Days * 86400000)

        If SignDigit = False Then

            Return Days & AyracTime & Hours & AyracTime & Minutes & AyracTime & Seconds & "." & Format(MiliSeconds, "000")
        Else

            Return "-" & Days & AyracTime & Hours & AyracTime & Minutes & AyracTime & Seconds & "." & Format(MiliSeconds, "000")
        End If

    End Function
    ''' <summary>
    ''' Appends to DataGridView1 every DataGridView2 row of the group, copying columns 3 to 7 and 13
    ''' into columns 0 to 5 along with four error texts. Rows already in DataGridView1 are kept,
    ''' since the grid is not cleared here.
    ''' </summary>
    Private Sub GroupGetir(ByVal GroupName As String)
        Dim x1 As String() = Split(GroupName, "'")
        Dim y As Integer
        ' When the new-row placeholder is shown it is always last, so the row just added by
        ' Rows.Add sits at RowCount-2 instead of RowCount-1.
        If Not DataGridView1.AllowUserToAddRows Then
            y = 1
        Else
            y = 2
        End If
        For x As Integer = 0 To DataGridView2.RowCount - 1
            If x1(0) = DataGridView2.Rows.Item(x).Cells(1).Value Then
                DataGridView1.Rows.Add()
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(0).Value = _
                DataGridView2.Rows.Item(x).Cells(3).Value
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(1).Value = _
                DataGridView2.Rows.Item(x).Cells(4).Value
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(2).Value = _
                DataGridView2.Rows.Item(x).Cells(5).Value
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(3).Value = _
                DataGridView2.Rows.Item(x).Cells(6).Value
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(4).Value = _
                DataGridView2.Rows.Item(x).Cells(7).Value
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(5).Value = _
                DataGridView2.Rows.Item(x).Cells(13).Value
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(0).ErrorText = DataGridView2.Rows.Item(x).Cells(3).ErrorText
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(1).ErrorText = DataGridView2.Rows.Item(x).Cells(4).ErrorText
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(2).ErrorText = DataGridView2.Rows.Item(x).Cells(5).ErrorText
                DataGridView1.Rows.Item(DataGridView1.RowCount - y).Cells.Item(4).ErrorText = DataGridView2.Rows.Item(x).Cells(7).ErrorText

            End If
        Next
        If Not Connect.Enabled Then
            SenkronYap()
        Else
            HataKontrol()
        End If
    End Sub
    ''' <summary>
    ''' Maps each DataGridView2 row to the DataGridView1 row that shows the same tag name, -1 where
    ''' none does.
    ''' </summary>
    Private Sub SenkronYap()
        ' SenkronBlok is True only while Senkron is rebuilt, and the array is recreated so its
        ' length always equals DataGridView2's row count.
        SenkronBlok = True
        ReDim Senkron(DataGridView2.RowCount - 1)
        For x As Integer = 0 To DataGridView2.RowCount - 1
            Senkron(x) = -1
            For y As Integer = 0 To DataGridView1.RowCount - 1
                ' The first matching DataGridView1 row wins, and later rows with the same name are
                ' never mapped. Column 4 here pairs with column 1 there, the same pairing
                ' GroupGetir uses when it copies rows.
                If DataGridView1.Rows(y).Cells(1).Value = DataGridView2.Rows(x).Cells(4).Value Then
                    Senkron(x) = y
                    Exit For
                End If
            Next
        Next
        SenkronBlok = False
    End Sub
    ''' <summary>
    ''' Replaces a group's rows in DataGridView2 with the current contents of DataGridView1, at the
    ''' position where the group's first row was. GroupName must contain an apostrophe, because the
    ''' text after it fills column 2.
    ''' </summary>
    Private Sub GroupGotur(ByVal GroupName As String)
        Dim x1 As String() = Split(GroupName, "'")
        Dim Sec As Integer

        ' The group's row indexes are gathered in ascending order. The array has one slot more
        ' than there are rows, so it is large enough and slot 0 exists even when no row matches.
        Dim GroupSayisi(DataGridView2.RowCount) As Integer
        For x As Integer = 0 To DataGridView2.RowCount - 1
            If x1(0) = DataGridView2.Rows.Item(x).Cells(1).Value Then
                GroupSayisi(Sec) = x
                Sec += 1
            End If
        Next

        Sec -= 1
        ' Removal runs from the highest index down, so a deletion never shifts an index still to
        ' be removed: rows 3, 4 and 5 are removed as 5, 4, 3, and GroupSayisi(0) = 3 then marks
        ' where the group started.
        For z As Integer = 0 To Sec
            DataGridView2.Rows.Remove(DataGridView2.Rows.Item(GroupSayisi(Sec - z)))
        Next

        ' When the group had no rows, its new rows are appended at the end of DataGridView2.
        If Sec < 0 Then GroupSayisi(0) = DataGridView2.RowCount
        Dim y As Integer
        If Not DataGridView1.AllowUserToAddRows Then
            y = 1
        Else
            y = 2
        End If
        ' The bound RowCount - y stops before the new-row placeholder when it is shown, so only
        ' real rows are written back, at consecutive indexes from the group's start.
        For x As Integer = 0 To DataGridView1.RowCount - y
            DataGridView2.Rows.Insert(GroupSayisi(0) + x)
            ' Column 0 is cleared, columns 1 and 2 get the two parts of GroupName, and columns 3
            ' to 7 and 13 take DataGridView1 columns 0 to 5, mirroring GroupGetir.
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(0).Value = ""
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(1).Value = x1(0)
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(2).Value = x1(1)

            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(3).Value = _
            DataGridView1.Rows.Item(x).Cells.Item(0).Value
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(4).Value = _
            DataGridView1.Rows.Item(x).Cells.Item(1).Value
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(5).Value = _
            DataGridView1.Rows.Item(x).Cells.Item(2).Value
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(6).Value = _
            DataGridView1.Rows.Item(x).Cells.Item(3).Value
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(7).Value = _
            DataGridView1.Rows.Item(x).Cells.Item(4).Value
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(13).Value = _
            DataGridView1.Rows.Item(x).Cells.Item(5).Value

            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(3).ErrorText = _
            DataGridView1.Rows.Item(x).Cells.Item(0).ErrorText
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(4).ErrorText = _
            DataGridView1.Rows.Item(x).Cells.Item(1).ErrorText
            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(5).ErrorText = _
            DataGridView1.Rows.Item(x).Cells.Item(2).ErrorText

            DataGridView2.Rows.Item(GroupSayisi(0) + x).Cells.Item(7).ErrorText = _
            DataGridView1.Rows.Item(x).Cells.Item(4).ErrorText

        Next

        ' After the write-back, the tag count is refreshed and TagDiz puts DataGridView2 into tree
        ' order.
        TagCount.Text = DataGridView2.RowCount
        TagDiz()

    End Sub
    ''' <summary>
    ''' Rebuilds DataGridView2 so its rows follow the order of the child nodes under TreeView1's
    ''' first root, with each node's rows kept together in their existing relative order.
    ''' </summary>
    Private Sub TagDiz()
        If TreeView1.Nodes.Count < 1 Then Exit Sub
        ' DEGER holds the 13 saved fields (nine values and four error texts) for up to RowCount
        ' rows, indexed by output position Sec.
        Dim DEGER(12, DataGridView2.RowCount - 1) As String, x1() As String, Sec As Integer
        For x As Integer = 0 To TreeView1.Nodes.Item(0).Nodes.Count - 1
            For y As Integer = 0 To DataGridView2.RowCount - 1

                ' A row is collected only when its column 1 matches the text before the apostrophe
                ' of a child node. Rows of any other group are not collected, so they are gone
                ' once the grid is cleared.
                x1 = Split(TreeView1.Nodes.Item(0).Nodes.Item(x).Text, "'")
                If x1(0) = DataGridView2.Rows.Item(y).Cells(1).Value Then
                    DEGER(0, Sec) = DataGridView2.Rows.Item(y).Cells(0).Value
                    DEGER(1, Sec) = DataGridView2.Rows.Item(y).Cells(1).Value
                    DEGER(2, Sec) = DataGridView2.Rows.Item(y).Cells(2).Value
                    DEGER(3, Sec) = DataGridView2.Rows.Item(y).Cells(3).Value
                    DEGER(4, Sec) = DataGridView2.Rows.Item(y).Cells(4).Value
                    DEGER(5, Sec) = DataGridView2.Rows.Item(y).Cells(5).Value
                    DEGER(6, Sec) = DataGridView2.Rows.Item(y).Cells(6).Value
                    DEGER(7, Sec) = DataGridView2.Rows.Item(y).Cells(7).Value
                    DEGER(8, Sec) = DataGridView2.Rows.Item(y).Cells(13).Value

                    DEGER(9, Sec) = DataGridView2.Rows.Item(y).Cells(3).ErrorText
                    DEGER(10, Sec) = DataGridView2.Rows.Item(y).Cells(4).ErrorText
                    DEGER(11, Sec) = DataGridView2.Rows.Item(y).Cells(5).ErrorText
                    DEGER(12, Sec) = DataGridView2.Rows.Item(y).Cells(7).ErrorText
                    Sec += 1
                End If
            Next
        Next
        ' The values are copied out first because clearing removes the rows they were read from.
        DataGridView2.Rows.Clear()
        For e As Integer = 0 To Sec - 1

            DataGridView2.Rows.Add()
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(0).Value = DEGER(0, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(1).Value = DEGER(1, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(2).Value = DEGER(2, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(3).Value = DEGER(3, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(4).Value = DEGER(4, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(5).Value = DEGER(5, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(6).Value = DEGER(6, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(7).Value = DEGER(7, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(13).Value = DEGER(8, e)

            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(3).ErrorText = DEGER(9, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(4).ErrorText = DEGER(10, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(5).ErrorText = DEGER(11, e)
            DataGridView2.Rows.Item(DataGridView2.RowCount - 1).Cells(7).ErrorText = DEGER(12, e)
        Next
    End Sub

    ''' <summary>
    ''' Column and row of the current cell, refreshed on every change; CurrentCellAddress gives -1
    ''' for both when there is no current cell.
    ''' </summary>
    Private col, row As Int32
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        col = DataGridView1.CurrentCellAddress.X
        row = DataGridView1.CurrentCellAddress.Y
    End Sub
    ''' <summary>
    ''' Right-click opens the grid menu only while Connect is enabled and SelectNode equals 1.
    ''' Insert, Cut, Copy and Delete are disabled first and enabled again only when the grid has
    ''' more than one row and at least one row, or a row's first cell, is selected.
    ''' </summary>
    Private Sub DataGridView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseClick
        If e.Button <> MouseButtons.Right Then Exit Sub

        If Not Connect.Enabled Then Exit Sub
        If SelectNode <> 1 Then Exit Sub
        Insert.Enabled = False
        CutToolStripMenuItem.Enabled = False : CopyToolStripMenuItem.Enabled = False
        DeleteToolStripMenuItem.Enabled = False
        Dim Selected As Integer
        If DataGridView1.RowCount > 1 Then
            For x As Integer = 0 To DataGridView1.RowCount - 1
                If DataGridView1.Rows.Item(x).Selected Or DataGridView1.Rows.Item(x).Cells(0).Selected Then
                    Selected += 1
                End If
            Next
            If Selected > 0 Then
                Insert.Enabled = True
                CutToolStripMenuItem.Enabled = True : CopyToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
            End If
        End If
        ' DataGridMenuEnb can still suppress the menu after the items are set.
        If DataGridMenuEnb Then DataGridMenu.Show(MousePosition)
    End Sub
    ''' <summary>
    ''' Unlike the mouse handler, this one never disables the items, only enables them when
    ''' something is selected, and then maps control characters to the menu commands.
    ''' </summary>
    Private Sub DataGridView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGridView1.KeyPress

        If Not DataGridMenuEnb Then Exit Sub
        If Not Connect.Enabled Then Exit Sub
        If SelectNode <> 1 Then Exit Sub

        Dim Selected As Integer
        If DataGridView1.RowCount > 1 Then
            For x As Integer = 0 To DataGridView1.RowCount - 1
                If DataGridView1.Rows.Item(x).Selected Or DataGridView1.Rows.Item(x).Cells(0).Selected Then
                    Selected += 1
                End If
            Next
            If Selected > 0 Then
                Insert.Enabled = True
                CutToolStripMenuItem.Enabled = True : CopyToolStripMenuItem.Enabled = True
                DeleteToolStripMenuItem.Enabled = True
            End If
        End If

        ' Key characters 3, 24 and 22 are Ctrl+C, Ctrl+X and Ctrl+V.
        If Asc(e.KeyChar) = 3 Then
            CopyToolStripMenuItem.PerformClick()
        End If
        If Asc(e.KeyChar) = 24 Then
            CutToolStripMenuItem.PerformClick()
        End If
        If Asc(e.KeyChar) = 22 Then
            ' Paste runs whatever the selection, inserting at the current row.
            PasteToolStripMenuItem.PerformClick()
        End If
    End Sub
    Private Sub Insert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Insert.Click
        On Error Resume Next
        ' Inserts a blank row above the current row. With no current cell the index is -1, so the
        ' insert raises, On Error Resume Next skips it, and HataKontrol still runs.
        DataGridView1.Rows.Insert(DataGridView1.CurrentCellAddress.Y)
        HataKontrol()

    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        ' Copy must run before Delete so the rows are on the clipboard before they are removed.
        CopyToolStripMenuItem.PerformClick()
        DeleteToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ' Builds a header and then one record per selected row: six cell values separated by
        ' Chr(2), each record ending in ¶. Two selected rows give header¶r1¶r2¶, which the paste
        ' handler splits back apart.
        Dim CopyText As String = "CopyRow_WinTr¶"
        ' The loop stops at RowCount - 2, so the grid's last row is never copied.
        For row As Integer = 0 To DataGridView1.RowCount - 2
            If DataGridView1.Rows.Item(row).Selected Or DataGridView1.Rows.Item(row).Cells(0).Selected Then
                CopyText = CopyText & DataGridView1.Rows(row).Cells(0).Value & _
                       Chr(2) & DataGridView1.Rows(row).Cells(1).Value & _
                       Chr(2) & DataGridView1.Rows(row).Cells(2).Value & _
                       Chr(2) & DataGridView1.Rows(row).Cells(3).Value & _
                       Chr(2) & DataGridView1.Rows(row).Cells(4).Value & _
                       Chr(2) & DataGridView1.Rows(row).Cells(5).Value & "¶"
            End If
        Next row
        ' The text is stored under a custom format name, replacing the earlier clipboard content,
        ' and the paste handler reads it back under the same name.
        Clipboard.SetData("Profinet_Row", CopyText)
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ' Any error jumps to the label, so HataKontrol and GroupGotur still run after a partial
        ' paste. A failed header check exits before the label, leaving both grids untouched.
        On Error GoTo 1
        Dim ClipOrj As String = Clipboard.GetData("Profinet_Row")

        Dim Sira As Integer = DataGridView1.CurrentCellAddress.Y


        ' Splitting header¶r1¶r2¶ gives header, r1, r2 and an empty last part, so the loop runs
        ' from 1 to Length - 2.
        Dim ClipText() As String = Split(ClipOrj, "¶")
        If ClipText(0) <> "CopyRow_WinTr" Then Exit Sub

        For x As Integer = 1 To ClipText.Length - 2
            ' Each record is inserted at Sira, which advances after every complete record, so
            ' pasted rows keep the clipboard order starting at the current row.
            DataGridView1.Rows.Insert(Sira)
            Dim ClipRow() As String = Split(ClipText(x), Chr(2))
            If ClipRow.Length > 5 Then
                DataGridView1.Rows.Item(Sira).Cells.Item(0).Value = ClipRow(0)
                ' The tag name is made unique against both grids, and DataGridView1 already holds
                ' the rows pasted earlier in this loop.
                DataGridView1.Rows.Item(Sira).Cells.Item(1).Value = CopyTagNameKontrol(ClipRow(1))
                DataGridView1.Rows.Item(Sira).Cells.Item(2).Value = ClipRow(2)
                DataGridView1.Rows.Item(Sira).Cells.Item(3).Value = ClipRow(3)
                DataGridView1.Rows.Item(Sira).Cells.Item(4).Value = ClipRow(4)
                DataGridView1.Rows.Item(Sira).Cells.Item(5).Value = ClipRow(5)
                Sira += 1
            End If
        Next
1:      HataKontrol()
        ' The edited group is written back into DataGridView2, with the selected tree node's text
        ' as the group name.
        GroupGotur(TreeView1.SelectedNode.Text)
    End Sub
    ''' <summary>
    ''' Returns Orj_name when it equals no value in DataGridView1 column 1, DataGridView2 column 4
    ''' or NotAvaTagName. Otherwise it returns the first free name of Orj_name1, Orj_name2 and so
    ''' on: with Motor and Motor1 taken, the result is Motor2. The number is always added to the
    ''' original name, never to the last attempt.
    ''' </summary>
    Function CopyTagNameKontrol(ByVal Orj_name As String) As Object
        Dim MainName As New ArrayList
        Dim YeniName As New ArrayList
        Dim Sec As Integer
        For x As Integer = 0 To DataGridView1.RowCount - 1
            MainName.Add(DataGridView1.Rows.Item(x).Cells(1).Value)
        Next
        For y As Integer = 0 To DataGridView2.RowCount - 1
            YeniName.Add(DataGridView2.Rows.Item(y).Cells(4).Value)
        Next
        ' Matching is exact and case-sensitive, and the search repeats until a free name is found.
        Dim AramaText As String = Orj_name
Ara:
        If MainName.IndexOf(AramaText) = -1 AndAlso YeniName.IndexOf(AramaText) = -1 AndAlso _
            Array.IndexOf(NotAvaTagName, AramaText) = -1 Then Return AramaText
        Sec += 1
        AramaText = Orj_name & Sec
        GoTo Ara
    End Function
End Class
