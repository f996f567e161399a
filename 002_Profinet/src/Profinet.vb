Imports System.IO

Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl

    Private Sub ConOff()
        'Temizleme
        On Error Resume Next

        PokeTcp.Enabled = False
        DisConnect.Enabled = False
        Connect.Enabled = True
        ProgressBar1.Visible = False
        NewButton.Enabled = True
        OpenButton.Enabled = True
        SaveButton.Enabled = True
        SaveAs.Enabled = True
        RaiseEvent Connected_(False)
        Connection_ = False

        If SelectNode = 1 Then
            DataGridView1.Columns(0).ReadOnly = False
            DataGridView1.Columns(1).ReadOnly = False
            DataGridView1.Columns(2).ReadOnly = False
            DataGridView1.Columns(5).ReadOnly = False
            DataGridView1.AllowUserToAddRows = True
            DataGridView1.AllowUserToDeleteRows = True

        Else
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
        End If
        If AutoStart_ Then
            ReStart.Enabled = True
        End If

        stream.Close()
        profinet_device.Close()

    End Sub

    Private Sub ReadValue() 'Data çözümleme

        Dim ByteCounter As Short
        Dim ReadData As String

        Dim buffer(3) As Byte
        Dim BytCount As Integer
        Dim StartByte As Byte
        Dim bitdatas As Boolean
        Dim Deger As System.Collections.BitArray
        Dim bArr() As Byte

        If Connection_ = False Then
            RaiseEvent Connected_(True)
            Connection_ = True
        End If
        BytCount = Byt_Rcv(23) * 256 + Byt_Rcv(24)
        BytCount = BytCount / 8

        If Talep_BeklenenByt_ <> BytCount Then

            RaiseEvent ReadErr_(RowNo_)
            ReadValueBlok(RowNo_) = True
            ConFault = True
            If BadCount.Text < 2000000000 Then
                BadCount.Text = Val(BadCount.Text) + 1
            Else
                BadCount.Text = 0
            End If

            DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Color.Salmon
            RowNo_ += 1
        Else
            If Val(GoodCount.Text) < 200000 Then
                GoodCount.Text = Val(GoodCount.Text) + 1
            Else
                ClearCounter()
            End If

            StartByte = 25
            QueryBytCount.Text = BytCount
            ConFault = False
L1:
            bitdatas = False
            buffer(3) = Byt_Rcv(StartByte + ByteCounter)

            If DataGridView2.Rows(RowNo_).Cells(5).Value = "Boolean" Then
                bArr = BitConverter.GetBytes(CShort(buffer(3)))
                Deger = New System.Collections.BitArray(bArr)
                ReadData = Deger.Item(DataGridView2.Rows(RowNo_).Cells(12).Value)

                If Not RowNo_ + 1 > DataGridView2.RowCount - 1 Then
                    If Not DataGridView2.Rows(RowNo_).Cells(11).Value = DataGridView2.Rows(RowNo_ + 1).Cells(11).Value Then
                        ByteCounter += 1
                    ElseIf DataGridView2.Rows(RowNo_ + 1).Cells(12).Value = "" Then
                        ByteCounter += 1
                    ElseIf Not DataGridView2.Rows(RowNo_).Cells(9).Value = DataGridView2.Rows(RowNo_ + 1).Cells(9).Value Then
                        ByteCounter += 1
                    ElseIf Not DataGridView2.Rows(RowNo_).Cells(10).Value = DataGridView2.Rows(RowNo_ + 1).Cells(10).Value Then
                        ByteCounter += 1
                    ElseIf Not DataGridView2.Rows(RowNo_).Cells(1).Value = DataGridView2.Rows(RowNo_ + 1).Cells(1).Value Then
                        ByteCounter += 1
                    End If
                Else
                    ByteCounter += 1
                End If
            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "String" Then
                If DataGridView2.Rows(RowNo_).Cells(8).Value = 4 Then
                    If Byt_Rcv(StartByte + ByteCounter) > 32 Then
                        ReadData = Chr(Byt_Rcv(StartByte + ByteCounter))
                    End If
                    If Byt_Rcv(StartByte + ByteCounter + 1) > 32 Then
                        ReadData = ReadData & Chr(Byt_Rcv(StartByte + ByteCounter + 1))
                    End If
                    If Byt_Rcv(StartByte + ByteCounter + 2) > 32 Then
                        ReadData = ReadData & Chr(Byt_Rcv(StartByte + ByteCounter + 2))
                    End If
                    If Byt_Rcv(StartByte + ByteCounter + 3) > 32 Then
                        ReadData = ReadData & Chr(Byt_Rcv(StartByte + ByteCounter + 3))
                    End If
                    ByteCounter += 4
                ElseIf DataGridView2.Rows(RowNo_).Cells(8).Value = 2 Then
                    If Byt_Rcv(StartByte + ByteCounter) > 32 Then
                        ReadData = Chr(Byt_Rcv(StartByte + ByteCounter))
                    End If
                    If Byt_Rcv(StartByte + ByteCounter + 1) > 32 Then
                        ReadData = ReadData & Chr(Byt_Rcv(StartByte + ByteCounter + 1))
                    End If
                    ByteCounter += 2
                Else
                    ReadData = ""
                    For c As Integer = 1 To DataGridView2.Rows(RowNo_).Cells(13).Value

                        If ByteCounter >= BytCount Then GoTo Chıkıs
                        If Byt_Rcv(StartByte + ByteCounter) > 32 Then
                            ReadData = ReadData & Chr(Byt_Rcv(StartByte + ByteCounter))
                        End If
                        ByteCounter += 1
                    Next
                End If
            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Usigned int8" Then
                ReadData = buffer(3)
                ByteCounter += 1

            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Signed int8" Then
                If Byt_Rcv(StartByte + ByteCounter) < 128 Then
                    ReadData = buffer(3)
                Else
                    ReadData = buffer(3) - 256
                End If
                ByteCounter += 1
            Else
                buffer(2) = Byt_Rcv(StartByte + ByteCounter + 1)
                If DataGridView2.Rows(RowNo_).Cells(5).Value = "Counter" Then
                    Dim Counter As Integer
                    If buffer(3) < 10 Then
                        Counter = Hex(buffer(3))
                    Else
                        bitdatas = True : GoTo Chıkıs
                    End If
                    If buffer(2) < 16 Then
                        Counter = Counter & 0
                    End If
                    Counter = Counter & Hex(buffer(2))
                    ReadData = Counter
                    ByteCounter += 2
                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Usigned int16" Then
                    ReadData = BitConverter.ToUInt16(buffer, 2)
                    ByteCounter += 2

                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Signed int16" Then
                    ReadData = BitConverter.ToInt16(buffer, 2)
                    ByteCounter += 2

                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Simatic Time" Then

                    Dim Counter As Integer
                    Try
                        bArr = BitConverter.GetBytes(CShort(buffer(3)))
                        Deger = New System.Collections.BitArray(bArr)
                        Dim Multi As Integer = 10
                        If Deger.Item(4) = True And Deger.Item(5) = False Then
                            Multi = 100
                        End If
                        If Deger.Item(4) = False And Deger.Item(5) = True Then
                            Multi = 1000
                        End If
                        If Deger.Item(4) = True And Deger.Item(5) = True Then
                            Multi = 10000
                        End If

                        Counter = Hex(buffer(3))
                        If Counter > 9 Then
                            Counter = Mid(Counter, 2, 1)
                        End If
                        If buffer(2) < 16 Then
                            Counter = Counter & 0
                        End If
                        Counter = Counter & Hex(buffer(2))

                        If S5Time(Counter * Multi) = True Then
                            ReadData = Ret_Sayi

                        Else
                            bitdatas = True
                        End If

                    Catch ex As Exception
                        bitdatas = True
                    End Try
                    ByteCounter += 2

                Else
                    buffer(1) = Byt_Rcv(StartByte + ByteCounter + 2)
                    buffer(0) = Byt_Rcv(StartByte + ByteCounter + 3)

                    If DataGridView2.Rows(RowNo_).Cells(5).Value = "Usigned int32" Then
                        ReadData = BitConverter.ToUInt32(buffer, 0)
                        ByteCounter += 4

                    ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Signed int32" Then
                        ReadData = BitConverter.ToInt32(buffer, 0)
                        ByteCounter += 4

                    ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Floatpoint" Then
                        ReadData = BitConverter.ToSingle(buffer, 0)
                        ByteCounter += 4

                    ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Time" Then
                        ReadData = Time(BitConverter.ToInt32(buffer, 0))
                        ByteCounter += 4

                    ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Time Of Day" Then
                        ReadData = TimeOfDay(BitConverter.ToUInt32(buffer, 0))
                        ByteCounter += 4

                    ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Date" Then
                        Dim dated As Date = #1/1/1990#
                        dated = dated.AddDays(BitConverter.ToUInt16(buffer, 2))
                        ReadData = dated.ToShortDateString().ToString

                        ByteCounter += 4

                    Else

                    End If
                End If
            End If
Chıkıs:
            DataGridView2.Rows(RowNo_).HeaderCell.Value = QueryNo.ToString
            If (DataGridView2.RowCount - 1) = RowNo_ Then
                QueryNo = 0
            End If

            If bitdatas = False Then
                LastGoodValueTime(RowNo_) = Now
                If DataGridView2.Rows(RowNo_).Cells(6).Value <> ReadData Or ReadValueBlok(RowNo_) = True Then
                    If YazVar(YazSıra) Then
                        Dim Yaz As Integer = Array.IndexOf(YazRowNo, RowNo_)
                        If Yaz > -1 Then
                            If YazVar(Yaz) Then
                                GoTo Geç
                            Else
                                YazRowNo(Yaz) = -1

                            End If
                        End If
                    End If

                    DataGridView2.Rows(RowNo_).Cells(6).Value = ReadData
                    RaiseEvent ReadValue_(RowNo_, ReadData)
                    ReadValueBlok(RowNo_) = False
                End If
            Else
                RaiseEvent ReadErr_(RowNo_)
                ReadValueBlok(RowNo_) = True
                If BadCount.Text < 2000000000 Then
                    BadCount.Text = Val(BadCount.Text) + 1
                Else
                    BadCount.Text = 0
                End If
            End If
Geç:

            If SenkronBlok = False Then
                If Not Senkron(RowNo_) < 0 Then


                    DataGridView1.Rows(Senkron(RowNo_)).Cells(3).Value = ReadData
                    DataGridView1.Rows(Senkron(RowNo_)).HeaderCell.Value = (DataGridView2.Rows(RowNo_).HeaderCell.Value.ToString)
                    If bitdatas = False Then
                        If DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Color.Salmon Then DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Color.White
                    Else
                        DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Color.Salmon
                    End If
                End If
            End If
            RowNo_ += 1
            If DataGridView2.RowCount - 1 < RowNo_ Then
                GoTo Chıkıs1
            End If

            If ByteCounter < BytCount Then GoTo L1
        End If

Chıkıs1:
        GroupCyc()
        QueryNo += 1
    End Sub

    Private Sub ClearCounter()

        GoodCount.Text = 0

        If File.Exists(FileName_) Then
            Dim fileInfo As FileInfo = New FileInfo(FileName_)
            If fileInfo.CreationTime < Now.AddDays(-51) Then
                If GoodCount.Tag Is Nothing Then

                    If File.Exists(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\WinTr.exe") Then

                        Dim fileInfo1 As FileInfo = New FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\WinTr.exe")
                        If fileInfo1.LastWriteTime.AddDays(-1) > DerlemeZaman Then
                            TimeOutCnt = 0
                            AutoStart_ = False
                        End If

                    End If
                    GoodCount.Tag = "0"
                End If
            End If
        End If

    End Sub

    Private Sub GroupCyc()

        If RowNo_ > DataGridView2.RowCount - 1 Then RowNo_ = 0
        For a = 0 To GroupCnt - 1
            If RowNo_ = GroupFirstRow(a) Then
                GroupCycCnt += 1
                GoTo GD
            End If
        Next
        Exit Sub

GD:
        Dim GD As Boolean
        Dim gdd As Integer
        Dim st As String
        While 1
            If GroupCycCnt > GroupCnt - 1 Then
                GroupCycCnt = 0
                QueryNo = 0
            End If
            st = DataGridView2.Rows(GroupFirstRow(GroupCycCnt)).Cells(2).Value

            If GroupCycle(GroupCycCnt) >= Mid(st, 7, st.Length - 6) And ((Not GroupEnable(GroupCycCnt)) Or GD) Then
                GroupCycle(GroupCycCnt) = 1
                RowNo_ = GroupFirstRow(GroupCycCnt)
                Exit While
            Else
                GroupCycle(GroupCycCnt) += 1
            End If
            GroupCycCnt += 1
            gdd += 1
            If gdd > GroupCnt - 1 Then GD = True
        End While
    End Sub

    Private Sub ReStart_Tick(sender As System.Object, e As System.EventArgs) Handles ReStart.Tick
        ReStart.Enabled = False
        MpiConnect()
    End Sub

    Private Sub TreeView1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        RaiseEvent MouseUp(e)

        CycleSec.BackColor = Color.White
        NameSec.BackColor = Color.White
        TreeView1.SelectedNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
        Try
            If TreeView1.Nodes.Count > 0 Then
                Dim select1 As String
                select1 = TreeView1.SelectedNode.Text
                SelectNode = TreeView1.SelectedNode.Level
            End If

        Catch ex As Exception
            SelectNode = 0
            Exit Sub
        End Try

        If e.Button = Windows.Forms.MouseButtons.Right And Connect.Enabled = True Then
            AddGroup.Enabled = False
            CycleAc.Enabled = False
            NameAc.Enabled = False
            DeleteGroup.Enabled = False
            Group.Visible = False
            Dim SplitAr() As String
            If TreeView1.Nodes.Count < 1 Then
                If GroupMenuEnb Then GroupMenu.Show(MousePosition)
                Exit Sub
            End If
            Group.Visible = True
            If TreeView1.Nodes(0).Nodes.Count < 127 Then
                AddGroup.Enabled = True
            End If

            SplitAr = Split(TreeView1.SelectedNode.Text, "'")
            If TreeView1.SelectedNode.Level = 1 Then

                Group.Visible = True
                DeleteGroup.Enabled = True
                CycleAc.Enabled = True
                NameAc.Enabled = True
                SplitAr = Split(TreeView1.SelectedNode.Text, "'")
                CycleSec.Text = Mid(SplitAr(1), 7, SplitAr(1).Length - 6)
                NameSec.Text = SplitAr(0)

            End If
            If GroupMenuEnb Then GroupMenu.Show(MousePosition)
        End If

        If TreeView1.Nodes.Count < 1 Then Exit Sub
        If Connect.Enabled = False Then GoTo Temam
        For a = 0 To TreeView1.Nodes.Count - 1
            For b = 0 To TreeView1.Nodes(a).Nodes.Count - 1
                If TreeView1.Nodes(a).Nodes(b).Text = NodeOld_ Then
                    GroupGotur(NodeOld_)
                    GoTo Temam
                End If
            Next
        Next
        ValueGotur()

Temam:
        DataGridView1.Rows.Clear()

        If TreeView1.SelectedNode.Level = 0 Then
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
            NetworkGetir()
        End If

        If TreeView1.SelectedNode.Level = 1 Then
            If Connect.Enabled = True Then

                DataGridView1.Columns(0).ReadOnly = False
                DataGridView1.Columns(1).ReadOnly = False
                DataGridView1.Columns(2).ReadOnly = False
                DataGridView1.Columns(5).ReadOnly = False
                DataGridView1.AllowUserToAddRows = True
                DataGridView1.AllowUserToDeleteRows = True
            Else
                DataGridView1.Columns(0).ReadOnly = True
                DataGridView1.Columns(1).ReadOnly = True
                DataGridView1.Columns(2).ReadOnly = True
                DataGridView1.Columns(5).ReadOnly = True
                DataGridView1.AllowUserToAddRows = False
                DataGridView1.AllowUserToDeleteRows = False
            End If

            GroupGetir(TreeView1.SelectedNode.Text)

        End If
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub

    Private Sub NetworkGetir()

        Dim RowAdd As Integer = 1
        If DataGridView1.AllowUserToAddRows Then RowAdd = 2

        For x = 0 To DataGridView2.RowCount - 1

            DataGridView1.Rows.Add()

            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(0).Value = DataGridView2.Rows(x).Cells(3).Value
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(1).Value = DataGridView2.Rows(x).Cells(4).Value
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(2).Value = DataGridView2.Rows(x).Cells(5).Value
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(3).Value = DataGridView2.Rows(x).Cells(6).Value
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(4).Value = DataGridView2.Rows(x).Cells(7).Value
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(5).Value = DataGridView2.Rows(x).Cells(13).Value

            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(0).ErrorText = DataGridView2.Rows(x).Cells(3).ErrorText
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(1).ErrorText = DataGridView2.Rows(x).Cells(4).ErrorText

            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(2).ErrorText = DataGridView2.Rows(x).Cells(5).ErrorText
            DataGridView1.Rows(DataGridView1.RowCount - RowAdd).Cells(4).ErrorText = DataGridView2.Rows(x).Cells(7).ErrorText
        Next

        If Connect.Enabled = False Then SenkronYap()

    End Sub

End Class
