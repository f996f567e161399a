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
        RaiseEvent Connected_(Me, False)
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

    ''' <summary>
    ''' Starts a connection: the table's hidden columns, the per-tag and per-group state, the
    ''' surface as ConOff undoes it, and a new TcpClient that PokeTcp drives from here on.
    ''' </summary>
    Private Sub MpiConnect()
        If SelectNode = 1 Then GroupGotur(TreeView1.SelectedNode.Text)
        NetPropertDoldur()

        ReDim ReadValueBlok(DataGridView2.RowCount - 1)
        ReDim LastGoodValueTime(DataGridView2.RowCount - 1)
        ReDim YazVar(DataGridView2.RowCount)
        YazRowNo = Array.ConvertAll(YazVar, Function(b) -1)
        GroupCnt = 0
        For x As Integer = 0 To DataGridView2.RowCount - 1
            ' "M 10.3" gives M,10,3; "MW 100" gives MW,100; "DB1.DBX 4.2" gives DB1,DBX,4,2.
            Dim Par() As String = Split(Replace(DataGridView2.Rows(x).Cells(3).Value, " ", "."), ".")
            Dim k As Integer = IIf(Mid(Par(0), 1, 2) = "DB", 1, 0)
            ' An address with too few parts (an empty row, "DB1", "MW"), with a DB number, byte or bit
            ' that isn't a number ("MW x", "DBx.DBW 2"), or whose address or type HataKontrol flagged
            ' ("M 5" as Boolean, "M 5.20", "MW 99999999999") is read as "XY 1.0": the PLC refuses it,
            ' so its row gets ReadErr_ and a write to it SetErr_ while the others are read.
            If UBound(Par) <= k OrElse Not IsNumeric(Par(k + 1)) OrElse (k = 1 AndAlso Not IsNumeric(Mid(Par(0), 3))) OrElse
               (Par.Length > k + 2 AndAlso Not IsNumeric(Par(Par.Length - 1))) OrElse
               DataGridView2.Rows(x).Cells(3).ErrorText & DataGridView2.Rows(x).Cells(5).ErrorText <> "" Then Par = {"XY", "1", "0"} : k = 0
            Select Case Mid(Par(k), 2 + k, 1)
                Case "W" : DataGridView2.Rows(x).Cells(8).Value = 2
                Case "D" : DataGridView2.Rows(x).Cells(8).Value = 4
                Case Else : DataGridView2.Rows(x).Cells(8).Value = 1
            End Select
            DataGridView2.Rows(x).Cells(9).Value = IIf(k = 1, Mid(Par(0), 3), "0")
            DataGridView2.Rows(x).Cells(10).Value = IIf(k = 1, "DB", Mid(Par(0), 1, 1))
            DataGridView2.Rows(x).Cells(11).Value = CInt(Par(k + 1))
            DataGridView2.Rows(x).Cells(12).Value = IIf(Par.Length > k + 2, Par(Par.Length - 1), "")
            ReadValueBlok(x) = True
            ' Each run of rows of one group is one group entry.
            If x = 0 OrElse DataGridView2.Rows(x).Cells(1).Value <> DataGridView2.Rows(x - 1).Cells(1).Value Then
                GroupFirstRow(GroupCnt) = x
                GroupCycle(GroupCnt) = 1
                ReDim Preserve GroupName(GroupCnt)
                GroupName(GroupCnt) = DataGridView2.Rows(x).Cells(1).Value
                GroupCnt += 1
            End If
        Next
        ReDim Preserve GroupEnable(GroupCnt - 1)
        SenkronYap()
        RowNo_ = 0
        GroupCycCnt = 0
        QueryNo = 0
        YazSıra = 0
        Step_ = 0
        QueryWait = 0

        Connect.Enabled = False
        DisConnect.Enabled = True
        NewButton.Enabled = False
        OpenButton.Enabled = False
        SaveButton.Enabled = False
        SaveAs.Enabled = False
        For Each c As Integer In {0, 1, 2, 5}
            DataGridView1.Columns(c).ReadOnly = True
        Next
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        ProgressBar1.Visible = True

        start_byte_1 = New Byte() {3, 0, 0, 22, &H11, &HE0, 0, 0, 0, 1, 0, &HC0, 1, &HA, &HC1, 2, 1, 0, &HC2, 2, 1, CpuSlot}
        start_byte_2 = New Byte() {3, 0, 0, 25, 2, &HF0, &H80, &H32, 1, 0, 0, 0, 0, 0, 8, 0, 0, &HF0, 0, 0, 1, 0, 1, 1, &HE0}
        Try
            profinet_device = New TcpClient
            Baglanti = profinet_device.BeginConnect(PlcIpAddress, PlcPortAddress, Nothing, Nothing)
            QueryTime = Now
            PokeTcp.Interval = PollTime
            PokeTcp.Enabled = True
        Catch ex As Exception
            BaglantiHata()
        End Try
    End Sub

    Private Sub Connect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Connect.Click
        MpiConnect()
    End Sub

    Private Sub DisConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisConnect.Click
        ConOff()
    End Sub

    ''' <summary>
    ''' A lost or refused connection: the root node turns Salmon for PlcErrorList_ and ConOff runs.
    ''' </summary>
    Private Sub BaglantiHata()
        On Error Resume Next
        TreeView1.Nodes(0).BackColor = Color.Salmon
        ConOff()
    End Sub

    ''' <summary>
    ''' Step_ 0 waits for the connection, 1 for the connection confirm, 2 for the setup answer; at 3
    ''' QueryWait 1 awaits a read and 2 a write. With nothing awaited, a queued write goes first,
    ''' else the read from RowNo_.
    ''' </summary>
    Private Sub PokeTcp_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PokeTcp.Tick
        If TimeOutCnt <> -1 Then
            TimeOutCnt += 1
            If TimeOutCnt > 72000 Then
                AutoStart_ = False
                ConOff()
                RaiseEvent TimeOut_(Me)
                Exit Sub
            End If
        End If
        Try
            If Step_ = 0 Then
                If Not Baglanti.IsCompleted Then GoTo Bekle
                profinet_device.EndConnect(Baglanti)
                stream = profinet_device.GetStream
                stream.ReadTimeout = TimeOutTime
                Gonder(start_byte_1)
                Step_ = 1
                Exit Sub
            End If
            If Step_ < 3 Or QueryWait > 0 Then
                If profinet_device.Available < 4 Then GoTo Bekle
                TpktOku()
                If Step_ = 1 Then
                    If Byt_Rcv(5) <> &HD0 Then Throw New IOException("Connection refused")
                    Gonder(start_byte_2)
                    Step_ = 2
                    Exit Sub
                ElseIf Step_ = 2 Then
                    If Byt_Rcv(8) <> 3 Then Throw New IOException("Setup refused")
                    PduBoyu = Byt_Rcv(Byt_Rcv(3) - 2) * 256 + Byt_Rcv(Byt_Rcv(3) - 1)
                    Step_ = 3
                ElseIf QueryWait = 1 Then
                    ReadValue()
                Else
                    If Byt_Rcv(21) <> &HFF Then RaiseEvent SetErr_(Me, YazRowNo(YazSıra))
                    YazVar(YazSıra) = False
                    YazRowNo(YazSıra) = -1
                    YazSıra = (YazSıra + 1) Mod YazVar.Length
                End If
                QueryWait = 0
            End If

            If YazVar(YazSıra) Then
                ' A Boolean is written as one bit at its bit address, anything else as its bytes.
                Dim Satir As Integer = YazRowNo(YazSıra)
                Dim Veri() As Byte = YazVeri(Satir)
                Dim Bitler As Integer = Veri.Length * 8
                If DataGridView2.Rows(Satir).Cells(5).Value = "Boolean" Then
                    Bitler = 1
                    Sorgu(Satir, 1, 1, DataGridView2.Rows(Satir).Cells(12).Value)
                Else
                    Sorgu(Satir, Veri.Length, 2)
                End If
                Dim Yaz(34 + Veri.Length) As Byte
                send_byte.CopyTo(Yaz, 0)
                Yaz(2) = Yaz.Length >> 8
                Yaz(3) = Yaz.Length And 255
                Yaz(16) = 4 + Veri.Length
                Yaz(17) = 5
                Yaz(32) = IIf(Bitler = 1, 3, 4)
                Yaz(33) = Bitler >> 8
                Yaz(34) = Bitler And 255
                Veri.CopyTo(Yaz, 35)
                Gonder(Yaz)
                QueryWait = 2
            ElseIf DataGridView2.RowCount > 0 Then
                OkumaSorgusu()
                Gonder(send_byte)
                QueryWait = 1
            End If
            Exit Sub
Bekle:
            If Now > QueryTime.AddMilliseconds(TimeOutTime) Then Throw New TimeoutException
            If Step_ > 0 AndAlso profinet_device.Client.Poll(0, SelectMode.SelectRead) AndAlso profinet_device.Available = 0 Then Throw New IOException("Connection closed")
        Catch ex As Exception
            BaglantiHata()
        End Try
    End Sub

    Private Sub Gonder(ByVal Veri() As Byte)
        stream.Write(Veri, 0, Veri.Length)
        QueryTime = Now
    End Sub

    ''' <summary>
    ''' Reads one TPKT into Byt_Rcv; its length is in bytes 2-3.
    ''' </summary>
    Private Sub TpktOku()
        Array.Clear(Byt_Rcv, 0, Byt_Rcv.Length)
        Dim Boy As Integer = 4
        Dim Gelen As Integer
        While Gelen < Boy
            Dim n As Integer = stream.Read(Byt_Rcv, Gelen, Boy - Gelen)
            If n = 0 Then Throw New IOException("Connection closed")
            Gelen += n
            If Gelen >= 4 Then Boy = Byt_Rcv(2) * 256 + Byt_Rcv(3)
        End While
    End Sub

    ''' <summary>
    ''' Builds in send_byte the read request for Adet bytes (or bits, with transport size Ts 1) at
    ''' row Satir's area, DB and first byte, plus Bit.
    ''' </summary>
    Private Sub Sorgu(ByVal Satir As Integer, ByVal Adet As Integer, ByVal Ts As Byte, Optional ByVal Bit As Integer = 0)
        Dim Db As Integer = DataGridView2.Rows(Satir).Cells(9).Value
        Dim Alan As Integer = Array.IndexOf({"I", "Q", "M", "DB"}, DataGridView2.Rows(Satir).Cells(10).Value) + &H81
        Dim Adres As Integer = DataGridView2.Rows(Satir).Cells(11).Value * 8 + Bit
        poke = (poke + 1) And &HFFFF
        send_byte = New Byte() {3, 0, 0, 31, 2, &HF0, &H80, &H32, 1, 0, 0, poke >> 8, poke And 255, 0, 14, 0, 0, 4, 1, &H12, &HA, &H10, Ts,
                                Adet >> 8, Adet And 255, Db >> 8, Db And 255, Alan, Adres >> 16, (Adres >> 8) And 255, Adres And 255}
    End Sub

    ''' <summary>
    ''' The read from RowNo_: that row and the rows after it of the same group, area and DB whose
    ''' bytes follow without a gap, counted as ReadValue decodes them (bits of one byte share it),
    ''' with no more data than the granted PDU carries.
    ''' </summary>
    Private Sub OkumaSorgusu()
        Dim Sira As DataGridViewRowCollection = DataGridView2.Rows
        Dim Satir As Integer = RowNo_
        Dim Bayt As Integer
        Dim Katil As Boolean
        Do
            Dim Ekle As Integer = Boyut(Satir)
            Satir += 1
            Katil = Satir < Sira.Count AndAlso Sira(Satir).Cells(1).Value = Sira(RowNo_).Cells(1).Value AndAlso
                    Sira(Satir).Cells(9).Value = Sira(RowNo_).Cells(9).Value AndAlso Sira(Satir).Cells(10).Value = Sira(RowNo_).Cells(10).Value
            If Katil AndAlso Sira(Satir - 1).Cells(5).Value = "Boolean" AndAlso Sira(Satir).Cells(11).Value = Sira(Satir - 1).Cells(11).Value AndAlso
               Sira(Satir).Cells(12).Value <> "" Then Ekle = 0
            Bayt += Ekle
        Loop While Katil AndAlso Sira(Satir).Cells(11).Value = Sira(RowNo_).Cells(11).Value + Bayt AndAlso Bayt + Boyut(Satir) <= PduBoyu - 18
        Talep_BeklenenByt_ = Bayt
        Sorgu(RowNo_, Bayt, 2)
    End Sub

    ''' <summary>
    ''' The bytes a row takes: its address width, or for a String on a byte address its length.
    ''' </summary>
    Private Function Boyut(ByVal Satir As Integer) As Integer
        Boyut = DataGridView2.Rows(Satir).Cells(8).Value
        If DataGridView2.Rows(Satir).Cells(5).Value = "String" And Boyut = 1 Then Boyut = DataGridView2.Rows(Satir).Cells(13).Value
    End Function

    ''' <summary>
    ''' The write value (DataGridView2 column 7) of row Satir as the bytes ReadValue decodes for its
    ''' type.
    ''' </summary>
    Private Function YazVeri(ByVal Satir As Integer) As Byte()
        Dim Deger As String = DataGridView2.Rows(Satir).Cells(7).Value
        Dim Adet As Integer = Boyut(Satir)
        Dim Sayi As Long
        Select Case DataGridView2.Rows(Satir).Cells(5).Value
            Case "Boolean"
                Sayi = IIf(CBool(Deger), 1, 0)
            Case "String"
                Dim Harf(Adet - 1) As Byte
                For i As Integer = 1 To Math.Min(Adet, Deger.Length)
                    Harf(i - 1) = Asc(Mid(Deger, i, 1))
                Next
                Return Harf
            Case "Counter"
                Sayi = CLng("&H" & Deger)
            Case "Simatic Time"
                ' Time base 10 ms, 100 ms, 1 s or 10 s in bits 12-13, three BCD digits below.
                Sayi = MiliSaniye(Deger) \ 10
                Dim Taban As Integer
                While Sayi > 999
                    Sayi \= 10
                    Taban += 1
                End While
                Sayi = Taban * &H1000 + CLng("&H" & Sayi)
            Case "Floatpoint"
                Sayi = BitConverter.ToInt32(BitConverter.GetBytes(CSng(Deger)), 0)
            Case "Time", "Time Of Day"
                Sayi = MiliSaniye(Deger)
            Case "Date"
                Sayi = DateDiff(DateInterval.Day, #1/1/1990#, CDate(Deger))
            Case Else
                Sayi = CLng(Deger)
        End Select
        Dim Veri(Adet - 1) As Byte
        For i As Integer = 0 To Adet - 1
            Veri(i) = (Sayi >> (8 * (Adet - 1 - i))) And 255
        Next
        Return Veri
    End Function

    ''' <summary>
    ''' Milliseconds of a text as Time, TimeOfDay and S5Time write it: [-][days:]hours:minutes:seconds.ms.
    ''' </summary>
    Private Function MiliSaniye(ByVal Deger As String) As Long
        Dim Par() As String = Split(Replace(Replace(Deger, "-", ""), ".", AyracTime), AyracTime)
        Dim Carpan() As Long = {1, 1000, 60000, 3600000, 86400000}
        For i As Integer = 0 To Par.Length - 1
            MiliSaniye += CLng(Par(Par.Length - 1 - i)) * Carpan(i)
        Next
        If Mid(Deger, 1, 1) = "-" Then MiliSaniye = -MiliSaniye
    End Function

    Private Sub ReadValue() 'Data çözümleme

        Dim ByteCounter As Short
        Dim ReadData As String

        Dim buffer(3) As Byte
        Dim BytCount As Integer
        Dim StartByte As Byte
        Dim OkumaHata As Boolean
        Dim Deger As System.Collections.BitArray
        Dim bArr() As Byte

        If Connection_ = False Then
            RaiseEvent Connected_(Me, True)
            Connection_ = True
            ProgressBar1.Visible = False
            TreeView1.Nodes(0).BackColor = Color.White
        End If
        BytCount = Byt_Rcv(23) * 256 + Byt_Rcv(24)
        BytCount = BytCount / 8

        If Talep_BeklenenByt_ <> BytCount Then

            RaiseEvent ReadErr_(Me, RowNo_)
            ReadValueBlok(RowNo_) = True
            ConFault = True
            If BadCount.Text < 2000000000 Then
                BadCount.Text = Val(BadCount.Text) + 1
            Else
                BadCount.Text = 0
            End If

            If Not Senkron(RowNo_) < 0 Then DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Color.Salmon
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
            OkumaHata = False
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
                ReadData = ""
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
                        OkumaHata = True : GoTo Chıkıs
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
                            OkumaHata = True
                        End If

                    Catch ex As Exception
                        OkumaHata = True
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
                        ReadData = dated.ToShortDateString()

                        ByteCounter += 2

                    Else

                    End If
                End If
            End If
Chıkıs:
            DataGridView2.Rows(RowNo_).HeaderCell.Value = QueryNo.ToString
            If (DataGridView2.RowCount - 1) = RowNo_ Then
                QueryNo = 0
            End If

            If OkumaHata = False Then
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
                    RaiseEvent ReadValue_(Me, RowNo_, ReadData)
                    ReadValueBlok(RowNo_) = False
                End If
            Else
                RaiseEvent ReadErr_(Me, RowNo_)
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
                    If OkumaHata = False Then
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
        RaiseEvent MouseUp(Me, e)

        CycleSec.BackColor = Color.White
        NameSec.BackColor = Color.White
        TreeView1.SelectedNode = Me.TreeView1.GetNodeAt(e.X, e.Y)
        Try
            If TreeView1.Nodes.Count > 0 Then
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
