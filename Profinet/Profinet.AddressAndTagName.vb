' Edits the address and tag-name rows of this grid-based user control. Deleting selected rows and
' finishing a cell edit both rerun HataKontrol. Deleting also passes the selected tree node's text
' to GroupGotur, so a node must be selected when Delete is clicked. AdressDuzelt normalizes a
' typed address's case and spacing. TagNameBul proposes the next free "Tag_n" name by checking
' DataGridView1, DataGridView2 and the NotAvaTagName list.
Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl


#Region " Windows Form Designer generated code "

#End Region

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim deleteindis As Integer
        ' Holds the indexes of selected rows in ascending order; the scan stops at RowCount - 2,
        ' so the grid's last row is never collected.
        Dim deleterow(DataGridView1.RowCount) As Integer
        For i As Integer = 0 To DataGridView1.RowCount - 2
            If DataGridView1.Rows(i).Selected = True Or DataGridView1.Rows(i).Cells(0).Selected = True Then
                deleterow(deleteindis) = i
                deleteindis = deleteindis + 1
            End If
        Next
        ' Removes rows from the highest collected index down, so each removal leaves the indexes
        ' still to be removed unchanged; with rows 2 and 5 selected, row 5 goes first, then row 2.
        For z As Integer = 1 To deleteindis
            DataGridView1.Rows.Remove(DataGridView1.Rows(deleterow(deleteindis - z)))
        Next
        HataKontrol()
        GroupGotur(TreeView1.SelectedNode.Text)
    End Sub
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        HataKontrol()
    End Sub
    ''' <summary>
    ''' Uppercases each i, ı, q, m, w, b, d and x, leaving other characters as they are, then
    ''' inserts a space after the area prefix, so "mw10" becomes "MW 10" and "i0.1" becomes "I 0.1".
    ''' </summary>
    Public Function AdressDuzelt(ByVal str As String)
        For i As Integer = 1 To str.Length
            If Mid(str, i, 1) = "i" Or Mid(str, i, 1) = "ı" Then
                Mid(str, i, 1) = "I"
            End If

            If Mid(str, i, 1) = "q" Then
                Mid(str, i, 1) = "Q"
            End If

            If Mid(str, i, 1) = "m" Then
                Mid(str, i, 1) = "M"
            End If
            If Mid(str, i, 1) = "w" Then
                Mid(str, i, 1) = "W"
            End If
            If Mid(str, i, 1) = "b" Then
                Mid(str, i, 1) = "B"
            End If
            If Mid(str, i, 1) = "d" Then
                Mid(str, i, 1) = "D"
            End If
            If Mid(str, i, 1) = "x" Then
                Mid(str, i, 1) = "X"
            End If

        Next
        If Mid(str, 1, 1) = "I" Or Mid(str, 1, 1) = "Q" Or Mid(str, 1, 1) = "M" Then
            ' A second letter B, W or D belongs to the prefix, so the space goes after two
            ' characters instead of one; no space is added if one is already there.
            If Mid(str, 2, 1) <> "B" And Mid(str, 2, 1) <> "W" And Mid(str, 2, 1) <> "D" Then
                If Mid(str, 2, 1) <> " " Then
                    str = Mid(str, 1, 1) + " " + Mid(str, 2, str.Length - 1)
                End If

            Else
                If Mid(str, 3, 1) <> " " Then
                    str = Mid(str, 1, 2) + " " + Mid(str, 3, str.Length - 2)
                End If
            End If
        End If

        ' For "DB" addresses the space goes after the first three characters of the second
        ' dot-separated part, e.g. "db1.dbx0.1" becomes "DB1.DBX 0.1"; only the first three parts
        ' are kept.
        If Mid(str, 1, 2) = "DB" Then
            Dim olustur() As String
            olustur = Split(str, ".", -1, CompareMethod.Binary)
            If Mid(olustur(1), 4, 1) <> " " Then
                olustur(1) = Mid(olustur(1), 1, 3) + " " + Mid(olustur(1), 4, olustur(1).Length - 3)
            End If
            If olustur.Length < 3 Then
                str = olustur(0) + "." + olustur(1)
            Else
                str = olustur(0) + "." + olustur(1) + "." + olustur(2)
            End If

        End If

        Return str
    End Function
    ''' <summary>
    ''' Finds the largest numeric suffix after "Tag_" in each of the three sources and returns it
    ''' plus one, e.g. maxima 7, 3 and 9 give "Tag_10"; suffixes that are not numeric are ignored,
    ''' and with no matches at all the result is "Tag_1".
    ''' </summary>
    Public Function TagNameBul()
        Dim TagNo1 As Integer
        Dim TagNo2 As Integer
        Dim TagNo3 As Integer
        For i As Integer = 0 To DataGridView1.RowCount - 1
            If DataGridView1.Rows(i).Cells(1).Value <> "" Then
                If DataGridView1.Rows(i).Cells(1).Value.ToString.StartsWith("Tag_") Then
                    If DataGridView1.Rows(i).Cells(1).Value.ToString.Length > 4 Then
                        Dim TagNum As String
                        TagNum = Mid(DataGridView1.Rows(i).Cells(1).Value, 5, DataGridView1.Rows(i).Cells(1).Value.ToString.Length - 4)
                        If IsNumeric(TagNum) Then
                            ' CInt rounds the value, so a suffix such as "2.6" counts as 3.
                            If CDbl(TagNum) > TagNo1 Then
                                TagNo1 = CInt(TagNum)
                            End If
                        End If

                    End If

                End If
            End If

        Next
        For i As Integer = 0 To DataGridView2.RowCount - 1

            ' Reads tag names from column 4 here, while DataGridView1 keeps them in column 1.
            If DataGridView2.Rows(i).Cells(4).Value <> "" Then
                If DataGridView2.Rows(i).Cells(4).Value.ToString.StartsWith("Tag_") Then
                    If DataGridView2.Rows(i).Cells(4).Value.ToString.Length > 4 Then
                        Dim TagNum As String
                        TagNum = Mid(DataGridView2.Rows(i).Cells(4).Value, 5, DataGridView2.Rows(i).Cells(4).Value.ToString.Length - 4)
                        If IsNumeric(TagNum) Then
                            If CDbl(TagNum) > TagNo2 Then
                                TagNo2 = CInt(TagNum)
                            End If
                        End If

                    End If

                End If
            End If


        Next

        For i As Integer = 0 To NotAvaTagName.Count - 1
            If NotAvaTagName(i) <> "" Then
                If NotAvaTagName(i).ToString.StartsWith("Tag_") Then
                    If NotAvaTagName(i).ToString.Length > 4 Then
                        Dim TagNum As String
                        TagNum = Mid(NotAvaTagName(i), 5, NotAvaTagName(i).ToString.Length - 4)
                        If IsNumeric(TagNum) Then
                            If CDbl(TagNum) > TagNo3 Then
                                TagNo3 = CInt(TagNum)
                            End If
                        End If

                    End If

                End If
            End If


        Next

        ' On ties the earlier source wins, which gives the same number; if neither of the first
        ' two checks returns, TagNo3 is the largest.
        If TagNo1 >= TagNo2 Then
            If TagNo1 >= TagNo3 Then
                Return "Tag_" & TagNo1 + 1
            End If

        End If
        If TagNo2 >= TagNo1 Then
            If TagNo2 >= TagNo3 Then
                Return "Tag_" & TagNo2 + 1
            End If

        End If



        Return "Tag_" & TagNo3 + 1
    End Function
End Class
