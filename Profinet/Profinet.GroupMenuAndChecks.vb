' Edits a PLC connection and its read groups, held as texts in TreeView1. The root node stores
' comma-separated connection settings and each child is a group written "name'Cycle n".
' Network_Click edits the root through the NetProperties dialog, and NetPropertDoldur then parses
' the root into the connection fields. The group name and cycle boxes are checked on Enter and
' again on validation. They first update DataGridView2 rows that match the old group name in
' NodeOld_, then rewrite the node text and NodeOld_ in that order. integer_kontrol checks a text
' against a type name and leaves a normalized copy in Ret_Sayi for the caller.
Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Separator between time fields, read by the "Time" and "Time Of Day" branches of
    ''' integer_kontrol.
    ''' </summary>
    Dim AyracTime As Char
    Dim SelectNode As Byte
    ''' <summary>
    ''' Written by integer_kontrol before most True returns and by no False return, so callers
    ''' should read it only after a True result.
    ''' </summary>
    Dim Ret_Sayi As String
    ''' <summary>
    ''' Group node text as it was before the current edit; GroupCycChange and GroupNameChange match
    ''' its name part, so it must be refreshed after every rewrite of the node.
    ''' </summary>
    Dim NodeOld_ As String

    ''' <summary>
    ''' Lists DataGridView2 column 4 in row order, so a list index is also a row index. Each
    ''' DataGridView1 row whose column 1 is found there copies its column 3 into column 6 of that
    ''' row. IndexOf compares boxed values with Equals and returns only the first match.
    ''' </summary>
    Private Sub ValueGotur()
        Dim Goster As New ArrayList
        Dim bulunana As Integer

        For x = 0 To DataGridView2.RowCount - 1
            Goster.Add(DataGridView2.Rows(x).Cells(4).Value)
        Next

        For x = 0 To DataGridView1.RowCount - 1
            bulunana = Goster.IndexOf(DataGridView1.Rows(x).Cells(1).Value)
            If bulunana > -1 Then
                DataGridView2.Rows(bulunana).Cells(6).Value = DataGridView1.Rows(x).Cells(3).Value
            End If
        Next
    End Sub
    Private Sub Network_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Network.Click
        Dim NetPro() As String
        ' Commits any pending edit, such as the name or cycle box, before the dialog opens.
        Me.Validate()
        ' A failing conversion is skipped, so a non-numeric or out-of-range field leaves that
        ' control at its previous value.
        On Error Resume Next
        If TreeView1.Nodes.Count = 0 Then
            TreeView1.Nodes.Add("Station 1,192.168.1.2,102,50,1,5000")
        End If
        NetPro = Split(TreeView1.Nodes.Item(0).Text, ",")
        NetProperties.TextBox2.Text = NetPro(0)
        NetProperties.TextBox1.Text = NetPro(1)
        NetProperties.NumericUpDown1.Value = NetPro(2)
        NetProperties.NumericUpDown2.Value = NetPro(3)
        If NetPro.Length > 4 Then
            NetProperties.NumericUpDown3.Value = NetPro(4)
        Else
            NetProperties.NumericUpDown3.Value = 1
        End If
        If NetPro.Length > 5 Then
            NetProperties.NumericUpDown4.Value = NetPro(5)
        Else
            NetProperties.NumericUpDown4.Value = 5000
        End If
        NetProperties.NumericUpDown1.BackColor = Color.White
        If NetProperties.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Rebuilt in the same six-field order that NetPropertDoldur splits.
            TreeView1.Nodes(0).Text = NetProperties.TextBox2.Text + "," + NetProperties.TextBox1.Text + "," + CStr(NetProperties.NumericUpDown1.Value) + "," + CStr(NetProperties.NumericUpDown2.Value)
            TreeView1.Nodes(0).Text = TreeView1.Nodes(0).Text + "," + CStr(NetProperties.NumericUpDown3.Value) + "," + CStr(NetProperties.NumericUpDown4.Value)
            NetPropertDoldur()
        End If

    End Sub
    ''' <summary>
    ''' Runs after the dialog is accepted, turning the root text into PlcName, PlcIpAddress,
    ''' PlcPortAddress, PollTime, CpuSlot and TimeOutTime.
    ''' </summary>
    Private Sub NetPropertDoldur()
        Dim NetPro() As String
        ' The root node text is "Name,Ip,Port,Poll,Slot,Timeout". A field that does not convert
        ' leaves its value as it was; four fields give slot 1 and time-out 5000, as above.
        On Error Resume Next
        NetPro = Split(TreeView1.Nodes.Item(0).Text, ",")
        PlcName = NetPro(0)
        PlcIpAddress = NetPro(1)
        PlcPortAddress = NetPro(2)
        PollTime = NetPro(3)
        CpuSlot = 1
        TimeOutTime = 5000
        If NetPro.Length > 4 Then CpuSlot = NetPro(4)
        If NetPro.Length > 5 Then TimeOutTime = NetPro(5)
    End Sub
    Private Sub AddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddGroup.Click
        ' With groups "Group 1" and "Group 3" present, this adds "Group 2'Cycle 1".
        TreeView1.Nodes(0).Nodes.Add(GroupNameBul() & "'Cycle 1")
        ' Expands the selected node, which shows the new group only when the root is selected.
        TreeView1.SelectedNode.Expand()
    End Sub
    Private Sub DeleteGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteGroup.Click
        DataGridView1.Rows.Clear()
        ' The selected node's text is handed to GroupGotur before the node is removed.
        GroupGotur(TreeView1.SelectedNode.Text)
        TreeView1.SelectedNode.Remove()
        DataGridView1.Columns(0).ReadOnly = True
        DataGridView1.Columns(1).ReadOnly = True
        DataGridView1.Columns(2).ReadOnly = True
        DataGridView1.Columns(5).ReadOnly = True
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        NetworkGetir()
        SelectNode = 0
    End Sub
    ''' <summary>
    ''' LemonChiffon marks the box as being edited, Salmon a rejected value and LightGreen an
    ''' accepted one.
    ''' </summary>
    Private Sub CycleSec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CycleSec.Click
        CycleSec.BackColor = Color.LemonChiffon
    End Sub
    Private Sub CycleSec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CycleSec.KeyDown
        Dim Name() As String
        ' KeyData includes modifiers, so only a plain Enter commits.
        If e.KeyData <> Keys.Enter Then Exit Sub
        ' The "Usigned int16" check refuses signs, decimals and exponents before the range test.
        If integer_kontrol("Usigned int16", CycleSec.Text) = False Then
            CycleSec.BackColor = Color.Salmon : Exit Sub
        End If
        ' The Enter path and the Validated handler below accept 1 to 10000, as GroupCycle_ does.
        If CDbl(CycleSec.Text) < 1 Or CDbl(CycleSec.Text) > 10000 Then
            CycleSec.BackColor = Color.Salmon : Exit Sub
        End If
        CycleSec.BackColor = Color.LightGreen
        ' Must run before the node text and NodeOld_ change, since it finds rows by the old name.
        ' For example, "Group 2'Cycle 1" with 500 entered sets column 2 to "Cycle 500" in rows
        ' whose column 1 is "Group 2".
        GroupCycChange()
        Name = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = Name(0) & "'" & "Cycle " & CycleSec.Text
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' Repeats the Enter path when focus leaves. After an Enter commit, NodeOld_ already holds the
    ''' new text, so the same values are written again.
    ''' </summary>
    Private Sub CycleSec_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles CycleSec.Validated
        Dim Name() As String
        If integer_kontrol("Usigned int16", CycleSec.Text) = False Then
            CycleSec.BackColor = Color.Salmon : Exit Sub
        End If
        If CDbl(CycleSec.Text) < 1 Or CDbl(CycleSec.Text) > 10000 Then
            CycleSec.BackColor = Color.Salmon : Exit Sub
        End If
        CycleSec.BackColor = Color.LightGreen
        GroupCycChange()
        Name = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = Name(0) & "'" & "Cycle " & CycleSec.Text
        NodeOld_ = TreeView1.SelectedNode.Text

    End Sub
    ''' <summary>
    ''' Compares only the name part of NodeOld_ with DataGridView2 column 1 and rewrites column 2 of
    ''' every matching row.
    ''' </summary>
    Private Sub GroupCycChange()
        Dim seperate() As String
        Dim x As Integer
        seperate = Split(NodeOld_, "'")
        For x = 0 To DataGridView2.RowCount - 1
            If (seperate(0) = DataGridView2.Rows(x).Cells(1).Value) Then
                DataGridView2.Rows(x).Cells(2).Value = "Cycle " + CycleSec.Text
            End If
        Next
    End Sub
    Private Sub NameSec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameSec.Click
        NameSec.BackColor = Color.LemonChiffon
    End Sub
    Private Sub NameSec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NameSec.KeyDown
        Dim Name() As String
        If e.KeyData <> Keys.Enter Then Exit Sub
        ' karekter raises GenericErr_ for a forbidden character, and GroupNameKontrol refuses a
        ' name already used by another group.
        If karekter(NameSec.Text) = False Then NameSec.BackColor = Color.Salmon : Exit Sub
        If GroupNameKontrol(NameSec.Text) = False Then
            NameSec.BackColor = Color.Salmon : Exit Sub
        End If
        NameSec.BackColor = Color.LightGreen
        ' Renames the matching grid rows while NodeOld_ still holds the old name.
        GroupNameChange()
        Name = Split(TreeView1.SelectedNode.Text, "'")
        ' Name(1) keeps the cycle part, so "Group 1'Cycle 100" renamed to "Pumps" becomes
        ' "Pumps'Cycle 100".
        TreeView1.SelectedNode.Text = NameSec.Text & "'" & Name(1)
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    Private Sub NameSec_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameSec.Validated
        Dim Name() As String
        If karekter(NameSec.Text) = False Then NameSec.BackColor = Color.Salmon : Exit Sub
        If GroupNameKontrol(NameSec.Text) = False Then
            NameSec.BackColor = Color.Salmon : Exit Sub
        End If
        NameSec.BackColor = Color.LightGreen
        GroupNameChange()
        Name = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = NameSec.Text & "'" & Name(1)
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' Like GroupCycChange, but writes the new name into column 1 itself.
    ''' </summary>
    Private Sub GroupNameChange()
        Dim seperate() As String
        Dim x As Integer
        seperate = Split(NodeOld_, "'")
        For x = 0 To DataGridView2.RowCount - 1
            If (seperate(0) = DataGridView2.Rows(x).Cells(1).Value) Then
                DataGridView2.Rows(x).Cells(1).Value = NameSec.Text
            End If
        Next

    End Sub
    ''' <summary>
    ''' Tries "Group 1", "Group 2" and so on, restarting the scan from the first child on any clash,
    ''' and returns the first name no child uses.
    ''' </summary>
    Function GroupNameBul()
        Dim sayac As Integer
        Dim strName As String
        Dim strSearch As String
        Dim Name() As String

        strSearch = "Group "

nodebul:
        sayac = sayac + 1
        strName = strSearch & sayac
        For x = 0 To TreeView1.Nodes(0).Nodes.Count - 1
            Name = Split(TreeView1.Nodes(0).Nodes(x).Text, "'")
            If (strName = Name(0)) Then GoTo nodebul
        Next
        Return strSearch & sayac
    End Function
    ''' <summary>
    ''' Returns True at once when isim equals the selected node's own name; otherwise the loop would
    ''' find the node itself and refuse an unchanged name. Any other existing child name gives
    ''' False.
    ''' </summary>
    Function GroupNameKontrol(ByVal isim As String)
        Dim x As Integer
        Dim seperate() As String

        seperate = Split(TreeView1.SelectedNode.Text, "'")
        If isim = seperate(0) Then Return True
        For x = 0 To TreeView1.Nodes(0).Nodes.Count - 1
            seperate = Split(TreeView1.Nodes(0).Nodes(x).Text, "'")
            If (isim = seperate(0)) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Refuses empty text without raising an event. Comma and apostrophe are refused because they
    ''' separate fields in the node texts.
    ''' </summary>
    Function karekter(ByVal str As String)
        Dim Sayac As Integer

        If str = "" Then Return False

        For Sayac = 1 To str.Length
            If Mid(str, Sayac, 1) = "," Then GoTo hata
            If Mid(str, Sayac, 1) = "'" Then GoTo hata
            If Mid(str, Sayac, 1) = "/" Then GoTo hata
            If Mid(str, Sayac, 1) = "\" Then GoTo hata
            If Mid(str, Sayac, 1) = Chr(&H2) Then GoTo hata
            If Mid(str, Sayac, 1) = ChrW(&HB6) Then GoTo hata ' ¶
        Next
        Return True
hata:
        ' str is ByVal, so reusing it for the message leaves the caller's text unchanged.
        str = Mid(str, Sayac, 1) & " Illegal Character" : RaiseEvent GenericErr_(Me, str) : Return False
    End Function
    ''' <summary>
    ''' Chooses a branch by the exact tip text; an unrecognized tip falls through to the
    ''' whole-number check with bounds 0 to 1.
    ''' </summary>
    Function integer_kontrol(ByVal tip As String, ByVal textt As String)
        Dim Low_, Hig_ As String
        Dim Sonuc As Single
        Dim CutIslem As Integer
        If tip = "String" Then
            Ret_Sayi = textt : Return True
        ElseIf tip = "Date" Then
            Dim ParseTime As Date
            Try
                ParseTime = CDate(textt)
            Catch ex As Exception
                Return False
            End Try
            ' Both bounds are exclusive, so only years 1991 to 2167 pass.
            If ParseTime.Year > 1990 And ParseTime.Year < 2168 Then
                Ret_Sayi = ParseTime.ToShortDateString : Return True
            Else
                Return False
            End If
        ElseIf tip = "Time Of Day" Then
            Dim tod As Date
            Try
                tod = CDate(textt)
                ' Fields are not zero-padded, so 08:05:07 becomes 8, 5 and 7 joined by AyracTime,
                ' followed by the milliseconds in three digits, ".000".
                Ret_Sayi = tod.Hour & AyracTime & tod.Minute & AyracTime & tod.Second & "." & tod.Millisecond.ToString("000")
                Return True
            Catch ex As Exception
                Return False
            End Try
        ElseIf tip = "Time" Then
            Dim ayrac() As String
            Dim ayrac1() As String
            Dim time_ As Integer
            Dim negatif As Boolean
            Try
                ' Fields are days, hours, minutes and seconds with an optional fraction, and a
                ' minus sign is read only on the first field. For example, 1, 2, 3 and 4.5 give
                ' 86400000 + 7200000 + 180000 + 4500 = 93784500 ms. A total above 2147483647 ms,
                ' about 24.8 days, overflows CInt and returns False.
                ayrac = Split(textt, AyracTime)
                If Mid(ayrac(0), 1, 1) = "-" Then
                    negatif = True : ayrac(0) = Mid(ayrac(0), 2, ayrac(0).Length - 1)
                End If
                time_ = CInt(CDbl(ayrac(0)) * 86400000)
                If ayrac.Length > 1 Then
                    time_ = CInt(time_ + CDbl(ayrac(1)) * 3600000)
                End If
                If ayrac.Length > 2 Then
                    time_ = CInt(time_ + CDbl(ayrac(2)) * 60000)
                End If
                If ayrac.Length > 3 Then
                    ayrac1 = Split(ayrac(3), ".")
                    time_ = CInt(time_ + CDbl(ayrac1(0)) * 1000)
                    If ayrac1.Length > 1 Then
                        ' The part after the dot is a fraction of a second, so 4.5 and 4.500 both
                        ' add 4500 and 4.005 adds 4005.
                        time_ = CInt(time_ + CDbl("0" & Me.Ayrac & ayrac1(1)) * 1000)
                    End If
                End If
                If negatif = False Then
                    Ret_Sayi = Time(time_)
                Else
                    ' The whole total is negated, not only the days field.
                    time_ = time_ * -1
                    Ret_Sayi = Time(time_)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        ElseIf tip = "Simatic Time" Then
            Dim s5t As UInteger
            Dim ParseTime As TimeSpan
            Dim dt As Date
            Try
                ' Only the time of day is kept, so any date part is dropped before S5Time checks
                ' the milliseconds.
                dt = CDate(textt)
                ParseTime = dt.TimeOfDay()
                s5t = ParseTime.TotalMilliseconds
                If (S5Time(s5t) = True) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        Else
            Low_ = "0"
            Hig_ = "1"

            ' Text that is empty or ends in a space, minus or plus is refused before IsNumeric
            ' runs.
            If textt = "" Then Return False
            If Mid(textt, textt.Length, 1) = (" ") Then Return False
            If Mid(textt, textt.Length, 1) = "-" Then Return False
            If Mid(textt, textt.Length, 1) = "+" Then Return False
            If tip = "Floatpoint" Then GoTo FloatPoint_

            If tip = "Boolean" Then
                ' A numeric 0 or 1 maps to False or True. Otherwise only the lower, upper and
                ' capitalized spellings of the words are accepted, so "tRue" fails.
                If IsNumeric(textt) = True Then
                    If Val(textt) = 0 Then
                        Ret_Sayi = CStr(False) : Return True
                    End If
                    If Val(textt) = 1 Then
                        Ret_Sayi = CStr(True) : Return True
                    End If
                End If

                If textt = "false" Then textt = "False"
                If textt = "FALSE" Then textt = "False"
                If textt = "true" Then textt = "True"
                If textt = "TRUE" Then textt = "True"
                If textt = "False" Then
                    Ret_Sayi = CStr(False) : Return True
                End If
                If textt = "True" Then
                    Ret_Sayi = CStr(True) : Return True
                End If
                Return False
            End If

            If tip = "Usigned int8" Then
                Low_ = "0"
                Hig_ = "255"
            End If
            If tip = "Signed int8" Then
                Low_ = "-128"
                Hig_ = "127"
            End If
            If tip = "Counter" Then
                Low_ = "0"
                Hig_ = "999"
            End If
            If tip = "Usigned int16" Then
                Low_ = "0"
                Hig_ = "65535"
            End If

            If tip = "Signed int16" Then
                Low_ = "-32768"
                Hig_ = "32767"
            End If

            If tip = "Usigned int32" Then
                Low_ = "0"
                Hig_ = "4294967295"
            End If

            If tip = "Signed int32" Then
                Low_ = "-2147483648"
                Hig_ = "2147483647"
            End If

            ' Decimal marks and exponents are refused, so only whole numbers reach the bounds
            ' test. Bounds are compared as Double through Val, so "70000" fails "Usigned int16".
            If IsNumeric(textt) = True Then
                For CutIslem = 1 To textt.Length
                    If Mid(textt, CutIslem, 1) = "e" Or Mid(textt, CutIslem, 1) = "E" Then Return False
                    If Mid(textt, CutIslem, 1) = "," Or Mid(textt, CutIslem, 1) = "." Then Return False
                Next
                If Val(textt) > Val(Hig_) Then Return False
                If Val(textt) < Val(Low_) Then Return False
                ' The accepted text is kept as typed, so "007" stays "007".
                Ret_Sayi = textt
                Return True
            Else
                Return False
            End If
FloatPoint_:
            If textt = "" Then Return False
            If Mid(textt, textt.Length, 1) = (" ") Then Return False
            If Mid(textt, textt.Length, 1) = "-" Then Return False
            If Mid(textt, textt.Length, 1) = "+" Then Return False
            If IsNumeric(textt) = True Then
                Try
                    ' Ret_Sayi holds the Single converted back to text, so digits beyond Single
                    ' precision are lost.
                    Sonuc = CSng(textt)
                    Ret_Sayi = CStr(Sonuc) : Return True
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End If
    End Function
End Class
