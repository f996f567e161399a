' Validates and normalizes the tag table in DataGridView1 row by row, marking bad cells through
' ErrorText instead of stopping. When Connect is enabled, HataKontrol parses each address and
' fills in name, type and length for new rows. It then checks tag names against this grid,
' DataGridView2 and NotAvaTagName, checks the data type against the address width, and cleans the
' start and write values. When Connect is disabled and col is 4, it re-checks only the write value
' of row `row` and copies it, with its error, to the matching DataGridView2 row. Save As asks for
' a path and hands off to Kaydet.
Imports System.Collections

Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl

#Region "Variables"
    ''' <summary>
    ''' Separator put between the two zeros of the default start value written for a Floatpoint tag.
    ''' </summary>
    Dim Ayrac As Char
    Dim YazSıra As Integer
    ''' <summary>
    ''' Path chosen in the Save As dialog; it is set just before Kaydet runs.
    ''' </summary>
    Public FileName_ As String
    Public Event GenericErr As GenericErr_EventHandler

#End Region

#Region "Form Event"
    Private Sub HataKontrol()
        On Error GoTo L6
        TagCount.Text = DataGridView2.RowCount
        Dim Error_Row As Integer
        Dim Error_Col As Integer
        Dim Err_name As Integer
        Dim TagName_Control As ArrayList
        ' The text before the first apostrophe of the selected node is the device name, compared
        ' later with column 1 of DataGridView2.
        Dim name_control() As String = Split(Me.TreeView1.SelectedNode.Text, "'")
        Dim Devicename As String = name_control(0)

        If Connect.Enabled = True Then
            ' With the new-row placeholder shown, the last row is skipped: 5 rows with
            ' AllowUserToAddRows on make the loops run from 0 to 3.
            Dim Empty_RowNo As Integer = 1
            If Me.DataGridView1.AllowUserToAddRows = True Then
                Empty_RowNo = 2
            End If

            ' Snapshot of the names as they stand before this pass; names filled in by TagNameBul
            ' further down are not in it.
            Dim TagName_col As New ArrayList
            For Err_name = 0 To Me.DataGridView1.RowCount - Empty_RowNo
                TagName_col.Add(Me.DataGridView1.Rows(Err_name).Cells(1).Value)
            Next Err_name

            ' Column 4 of DataGridView2, kept in row order, so an IndexOf result can be used
            ' directly as a row index into that grid.
            TagName_Control = New ArrayList
            For Error_Col = 0 To DataGridView2.RowCount - 1
                TagName_Control.Add(DataGridView2.Rows(Error_Col).Cells(4).Value)
            Next

            'Error control
            Dim Ana_tip As String
            Dim Error_type As String
            For Error_Row = 0 To Me.DataGridView1.RowCount - Empty_RowNo

                Ana_tip = ""
                ' Old errors are cleared first, so each pass shows only what this pass finds.
                Me.DataGridView1.Rows(Error_Row).Cells(0).ErrorText = String.Empty
                Me.DataGridView1.Rows(Error_Row).Cells(1).ErrorText = String.Empty
                Me.DataGridView1.Rows(Error_Row).Cells(2).ErrorText = String.Empty
                Me.DataGridView1.Rows(Error_Row).Cells(4).ErrorText = String.Empty

                ' From here an exception while parsing an address jumps to L1 and marks it wrong.
                ' For example, "M 5" with no bit part fails when reading name_control(1). GoTo -1
                ' first ends the error an earlier row jumped to L1 with, so this row's is caught too.
                On Error GoTo -1
                On Error GoTo L1
                'Adres kontrol
                Error_type = Me.DataGridView1.Rows(Error_Row).Cells(0).Value
                ' An empty address, or one starting with a space, is wrong at once.
                If Error_type = "" Or Mid(Error_type, 1, 1) = " " Then GoTo L1

                ' The normalized address is written back, so the grid shows the form that was
                ' checked.
                Error_type = AdressDuzelt(Error_type)
                Me.DataGridView1.Rows(Error_Row).Cells(0).Value = Error_type

                ' Area addresses carry their offset from character 4 on, so "MW 100" gives "100".
                ' The limits keep the last byte at 8191: a word at 8190 covers 8190–8191, and a
                ' dword at 8188 covers 8188–8191.
                Select Case Mid(Error_type, 1, 2)
                    Case "MB", "IB", "QB"
                        ' Ana_tip is set before the checks, so it keeps the width even when the
                        ' address is then marked wrong.
                        Ana_tip = "Byte"
                        If integer_kontrol("Usigned int16", Mid(Error_type, 4, Error_type.Length - 3)) = False Then GoTo L1
                        If Val(Mid(Error_type, 4, Error_type.Length - 3)) > 8191 Then GoTo L1
                        GoTo L2
                    Case "MW", "IW", "QW"
                        Ana_tip = "Word"
                        If integer_kontrol("Usigned int16", Mid(Error_type, 4, Error_type.Length - 3)) = False Then GoTo L1
                        If Val(Mid(Error_type, 4, Error_type.Length - 3)) > 8190 Then GoTo L1
                        GoTo L2
                    Case "MD", "ID", "QD"
                        Ana_tip = "Dword"
                        If integer_kontrol("Usigned int16", Mid(Error_type, 4, Error_type.Length - 3)) = False Then GoTo L1
                        If Val(Mid(Error_type, 4, Error_type.Length - 3)) > 8188 Then GoTo L1
                        GoTo L2
                    Case "M ", "I ", "Q "
                        Ana_tip = "Bool"
                        ' "M 5.3" splits into "M 5" and "3": byte 5 is read from character 3, and
                        ' bit 3 must be 0 to 7. Reusing name_control does no harm because
                        ' Devicename was already taken from it.
                        name_control = Split(Error_type, ".")
                        If integer_kontrol("Usigned int16", Mid(name_control(0), 3, Error_type.Length - 2)) = False Then GoTo L1
                        If Val(Mid(name_control(0), 3, Error_type.Length - 2)) > 8191 Then GoTo L1
                        If integer_kontrol("Usigned int16", name_control(1)) = False Then GoTo L1
                        If Val(name_control(1)) > 7 Then GoTo L1
                        GoTo L2

                    Case Else

                        ' Data block addresses look like "DB10.DBX 4.2": the block number follows
                        ' "DB", the offset starts at character 5 of the second part, and DBX adds
                        ' a bit in the third part. A DBX address with no third part raises an
                        ' error that lands on L1.
                        Dim name_Ayrac() As String = Split(Error_type, ".")
                        If Mid(name_Ayrac(0), 1, 2) = "DB" Then
                            If integer_kontrol("Usigned int16", Mid(name_Ayrac(0), 3, Error_type.Length - 2)) = False Then GoTo L1
                            If Val(Mid(name_Ayrac(0), 3, Error_type.Length - 2)) > 8191 Then GoTo L1
                        End If

                        ' Fewer than two parts, or a second part matching none of the four
                        ' prefixes, falls through to L1.
                        If name_Ayrac.Length < 2 Then GoTo L1

                        Select Case Mid(name_Ayrac(1), 1, 3)
                            Case "DBB"
                                Ana_tip = "Byte"
                                If integer_kontrol("Usigned int16", Mid(name_Ayrac(1), 5, Error_type.Length - 4)) = False Then GoTo L1
                                If Val(Mid(name_Ayrac(1), 5, Error_type.Length - 4)) > 8191 Then GoTo L1
                                GoTo L2

                            Case "DBW"
                                Ana_tip = "Word"
                                If integer_kontrol("Usigned int16", Mid(name_Ayrac(1), 5, Error_type.Length - 4)) = False Then GoTo L1
                                If Val(Mid(name_Ayrac(1), 5, Error_type.Length - 4)) > 8190 Then GoTo L1
                                GoTo L2

                            Case "DBD"
                                Ana_tip = "Dword"
                                If integer_kontrol("Usigned int16", Mid(name_Ayrac(1), 5, Error_type.Length - 4)) = False Then GoTo L1
                                If Val(Mid(name_Ayrac(1), 5, Error_type.Length - 4)) > 8188 Then GoTo L1
                                GoTo L2

                            Case "DBX"
                                Ana_tip = "Bool"
                                If integer_kontrol("Usigned int16", Mid(name_Ayrac(1), 5, Error_type.Length - 4)) = False Then GoTo L1
                                If Val(Mid(name_Ayrac(1), 5, Error_type.Length - 4)) > 8191 Then GoTo L1
                                If integer_kontrol("Usigned int16", name_Ayrac(2)) = False Then GoTo L1
                                If Val(name_Ayrac(2)) > 7 Then GoTo L1
                                GoTo L2
                        End Select
                End Select

' Reached by GoTo, by falling out of the Select, or through the row's error handler; valid
' addresses jump past it to L2.
L1:             Me.DataGridView1.Rows(Error_Row).Cells(0).ErrorText = "Wrong Adress!"
L2:             'Tag name

                ' Only rows with both name and type empty are filled in; the value written to
                ' column 5 is the width in bytes.
                If Me.DataGridView1.Rows(Error_Row).Cells(1).Value = "" And Me.DataGridView1.Rows(Error_Row).Cells(2).Value = "" Then
                    If Ana_tip = "Bool" Then
                        Me.DataGridView1.Rows(Error_Row).Cells(1).Value = TagNameBul()
                        Me.DataGridView1.Rows(Error_Row).Cells(2).Value = "Boolean"
                        Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                    End If
                    If Ana_tip = "Byte" Then
                        Me.DataGridView1.Rows(Error_Row).Cells(1).Value = TagNameBul()
                        Me.DataGridView1.Rows(Error_Row).Cells(2).Value = "Usigned int8"
                        Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                    End If
                    If Ana_tip = "Word" Then
                        Me.DataGridView1.Rows(Error_Row).Cells(1).Value = TagNameBul()
                        Me.DataGridView1.Rows(Error_Row).Cells(2).Value = "Usigned int16"
                        Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 2
                    End If
                    If Ana_tip = "Dword" Then
                        Me.DataGridView1.Rows(Error_Row).Cells(1).Value = TagNameBul()
                        Me.DataGridView1.Rows(Error_Row).Cells(2).Value = "Usigned int32"
                        Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 4
                    End If
                End If

                If Me.DataGridView1.Rows(Error_Row).Cells(1).Value = "" Or Mid(Me.DataGridView1.Rows(Error_Row).Cells(1).Value, 1, 1) = " " Then
                    Me.DataGridView1.Rows(Error_Row).Cells(1).ErrorText = "Tag Name Empty!"
                End If

                ' When the name is both empty and fails karekter, "Illegal character!" replaces
                ' the empty-name message.
                If karekter(Me.DataGridView1.Rows(Error_Row).Cells(1).Value) = False Then
                    Me.DataGridView1.Rows(Error_Row).Cells(1).ErrorText = "Illegal character!"
                End If

                'Tag name
                Err_name = TagName_col.IndexOf(Me.DataGridView1.Rows(Error_Row).Cells(1).Value)
                ' IndexOf returns the first row with this name, so only later copies are marked.
                ' If rows 0 and 3 are both named "Motor", row 3 is marked and row 0 is not.
                If Err_name > -1 Then
                    If Error_Row <> Err_name Then
                        Me.DataGridView1.Rows(Error_Row).Cells(1).ErrorText = "Same Tag name detection!"
                    End If
                End If

                ' With SelectNode 2, a name also used in DataGridView2 under a different device is
                ' a clash; rows of the same device are not.
                If SelectNode = 2 Then
                    Error_Col = TagName_Control.IndexOf(Me.DataGridView1.Rows(Error_Row).Cells(1).Value)
                    If Error_Col > -1 Then
                        If Devicename <> DataGridView2.Rows(Error_Col).Cells(1).Value Then
                            Me.DataGridView1.Rows(Error_Row).Cells(1).ErrorText = "Same Tag name detection!"
                        End If
                    End If
                End If

                ' Names found in NotAvaTagName are marked whatever the rest of the table holds.
                Err_name = Array.IndexOf(NotAvaTagName, Me.DataGridView1.Rows(Error_Row).Cells(1).Value)
                If Err_name > -1 Then
                    Me.DataGridView1.Rows(Error_Row).Cells(1).ErrorText = "Same Tag name detection!"
                End If

                Error_type = DataGridView1.Rows(Error_Row).Cells(2).Value

                ' String types skip the width check and go on to the length handling at the end of
                ' the loop; only a bit address refuses them.
                If Error_type = "String" Then
                    If Ana_tip = "Bool" Then
                        Me.DataGridView1.Rows(Error_Row).Cells(2).ErrorText = "Wrong value type!"
                        Continue For
                    End If
                Else
                    ' Column 5 is forced to the width of the address, and the type must fit that
                    ' width. For example, a Word address accepts "Date" or "Counter" but not
                    ' "Floatpoint".
                    Select Case Ana_tip
                        Case "Bool"
                            Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                            If Error_type = "Boolean" Then GoTo L3
                        Case "Byte"
                            Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                            If Error_type = "Usigned int8" Or Error_type = "Signed int8" Then GoTo L3
                        Case "Word"
                            Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 2
                            If Error_type = "Usigned int16" Or Error_type = "Signed int16" Or Error_type = "Date" Or Error_type = "Simatic Time" Or Error_type = "Counter" Then GoTo L3
                        Case "Dword"
                            Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 4
                            If Error_type = "Usigned int32" Or Error_type = "Signed int32" Or Error_type = "Floatpoint" Or Error_type = "Time" Or Error_type = "Time Of Day" Then GoTo L3
                    End Select
                    ' Any other pairing, including an unknown type or an empty Ana_tip, is marked
                    ' and skips the start value check.
                    Me.DataGridView1.Rows(Error_Row).Cells(2).ErrorText = "Wrong value type!"
                    GoTo L4
' Column 3 takes Ret_Sayi when it parses for its type. Otherwise it is reset to a zero in that
' type's format, such as False, today's date, or a time with AyracTime between the parts.
L3:                 If integer_kontrol(Error_type, DataGridView1.Rows(Error_Row).Cells(3).Value) = False Then
                        If Error_type = "Boolean" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = False
                        ElseIf Error_type = "Floatpoint" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = "0" & Ayrac & "0"
                        ElseIf Error_type = "Simatic Time" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = "0" & AyracTime & "0" & AyracTime & "0.0"
                        ElseIf Error_type = "Time Of Day" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = "0" & AyracTime & "0" & AyracTime & "0.0"
                        ElseIf Error_type = "Time" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = "0" & AyracTime & "0" & AyracTime & "0" & AyracTime & "0.0"
                        ElseIf Error_type = "Date" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = Now.ToShortDateString
                        Else
                            Me.DataGridView1.Rows(Error_Row).Cells(3).Value = 0
                        End If
                    Else
                        Me.DataGridView1.Rows(Error_Row).Cells(3).Value = Ret_Sayi
                    End If

L4:

                    ' For the write value in column 4, an empty or leading-space entry is cleared;
                    ' anything else must parse for the type in column 2 and is then replaced by
                    ' Ret_Sayi.
                    If Me.DataGridView1.Rows(Error_Row).Cells(4).Value <> "" And Mid(Me.DataGridView1.Rows(Error_Row).Cells(4).Value, 1, 1) <> " " Then
                        If integer_kontrol(Me.DataGridView1.Rows(Error_Row).Cells(2).Value, Me.DataGridView1.Rows(Error_Row).Cells(4).Value) = True Then
                            Me.DataGridView1.Rows(Error_Row).Cells(4).Value = Ret_Sayi
                            Err_name = 1
                        Else
                            Me.DataGridView1.Rows(Error_Row).Cells(4).ErrorText = "Wrong Value!"
                        End If
                    Else
                        Me.DataGridView1.Rows(Error_Row).Cells(4).Value = ""
                    End If
                    ' Every non-String row ends here, so the length handling below runs only for
                    ' String rows.
                    Continue For
                End If

                ' For String rows, column 5 is a character count. A byte address keeps a user
                ' length from 1 to 210, and a blank or non-numeric length becomes 1, so 300
                ' becomes 210; word and dword addresses fix it at 2 and 4.
                Select Case Ana_tip
                    Case "Byte"
                        If Convert.ToString(Me.DataGridView1.Rows(Error_Row).Cells(5).Value) = "" Then
                            Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                        Else
                            If Not IsNumeric(Me.DataGridView1.Rows(Error_Row).Cells(5).Value) Then
                                Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                            Else
                                If Me.DataGridView1.Rows(Error_Row).Cells(5).Value > 210 Then
                                    Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 210
                                ElseIf Me.DataGridView1.Rows(Error_Row).Cells(5).Value <= 0 Then
                                    Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 1
                                End If
                            End If
                        End If
                    Case "Word"
                        Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 2
                    Case "Dword"
                        Me.DataGridView1.Rows(Error_Row).Cells(5).Value = 4
                End Select

                ' Start and write values longer than that count are cut, so "ABCDEFG" with length
                ' 4 becomes "ABCD".
                If Convert.ToString(Me.DataGridView1.Rows(Error_Row).Cells(3).Value).Length > Me.DataGridView1.Rows(Error_Row).Cells(5).Value Then
                    Me.DataGridView1.Rows(Error_Row).Cells(3).Value = Mid(Me.DataGridView1.Rows(Error_Row).Cells(3).Value.ToString, 1, Me.DataGridView1.Rows(Error_Row).Cells(5).Value)
                End If


                If Convert.ToString(Me.DataGridView1.Rows(Error_Row).Cells(4).Value).Length > Me.DataGridView1.Rows(Error_Row).Cells(5).Value Then
                    Me.DataGridView1.Rows(Error_Row).Cells(4).Value = Mid(Me.DataGridView1.Rows(Error_Row).Cells(4).Value.ToString, 1, Me.DataGridView1.Rows(Error_Row).Cells(5).Value)
                End If

            Next
        ElseIf col = 4 Then
            'Var oalnlar değiştiriliyor !written
            Dim yaz_var As Boolean
            ' Runs only when Connect is disabled and col is 4, and checks nothing but the write
            ' value of row `row`; an exception here goes to L6.
            Me.DataGridView1.Rows(row).Cells(4).ErrorText = String.Empty
            If Me.DataGridView1.Rows(row).Cells(2).Value = "String" Then
                Dim Veri As String = ""
                ' String values are cut to the length in column 5, and any character whose Asc
                ' code is above 255 is replaced by Chr(255).
                If Me.DataGridView1.Rows(row).Cells(4).Value.ToString.Length > Me.DataGridView1.Rows(row).Cells(5).Value Then
                    Veri = Mid(Me.DataGridView1.Rows(row).Cells(4).Value.ToString, 1, Me.DataGridView1.Rows(row).Cells(5).Value)
                Else
                    Veri = Me.DataGridView1.Rows(row).Cells(4).Value
                End If

                For Error_Row = 1 To Veri.Length
                    If Asc(Mid(Veri, Error_Row, 1)) > 255 Then
                        Mid(Veri, Error_Row, 1) = Chr(255)
                    End If
                Next
                Me.DataGridView1.Rows(row).Cells(4).Value = Veri
                ' yaz_var records that there is a value to write; an empty or wrong value leaves
                ' it False.
                yaz_var = True
            Else

                'No value
                If Me.DataGridView1.Rows(row).Cells(4).Value = "" Or Mid(Me.DataGridView1.Rows(row).Cells(4).Value, 1, 1) = " " Then
                    Me.DataGridView1.Rows(row).Cells(4).Value = ""
                Else
                    'Error value
                    If integer_kontrol(Me.DataGridView1.Rows(row).Cells(2).Value, Me.DataGridView1.Rows(row).Cells(4).Value) = True Then
                        Me.DataGridView1.Rows(row).Cells(4).Value = Ret_Sayi
                        yaz_var = True
                    Else
                        Me.DataGridView1.Rows(row).Cells(4).ErrorText = "Wrong Value!"
                    End If
                End If
            End If

            ' The first DataGridView2 row whose column 4 holds this tag name gets the value and
            ' its error text in column 7. YazYerBul is called for that row only when yaz_var is
            ' True.
            For Error_Row = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Rows(Error_Row).Cells(4).Value = Me.DataGridView1.Rows(row).Cells(1).Value Then
                    If yaz_var = True Then
                        YazYerBul(Error_Row)
                    End If
                    DataGridView2.Rows(Error_Row).Cells(7).Value = Me.DataGridView1.Rows(row).Cells(4).Value
                    DataGridView2.Rows(Error_Row).Cells(7).ErrorText = Me.DataGridView1.Rows(row).Cells(4).ErrorText
                    Exit For
                End If
            Next
        End If
' Target of the outer error handler; reaching it after the loop ends the sub normally.
L6:
    End Sub
    Private Sub SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAs.Click
        ' An empty project tree raises GenericErr_ instead of opening the dialog.
        If Me.TreeView1.Nodes.Count = 0 Then
            RaiseEvent GenericErr_(Me, "Project is empty!")
        Else
            ' Cancelling the dialog leaves FileName_ as it was and saves nothing.
            If Me.SaveFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            Me.FileName_ = Me.SaveFileDialog1.FileName
            Kaydet()
        End If
    End Sub
#End Region

End Class
