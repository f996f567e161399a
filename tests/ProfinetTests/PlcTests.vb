' Connect, poll and write, against the PLC stand-in (stubs/plc) on 127.0.0.1.
Public Class PlcTests
    ''' <summary>
    ''' Group 1 with cycle 1, in the "name'Cycle n" form that the group lines and every tag in this
    ''' class refer to.
    ''' </summary>
    Private Const G1 As String = "Group 1'Cycle 1"

    <Fact>
    Public Sub ConnectReadsEachTypeAndLaterValuesArrive()
        ' Using disposes both Plc and Form1 when the block ends, even when an assertion fails.
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            ' Byte 0 is 05, binary 101, so bit 0.0 (Run) reads True and bit 0.1 (Stop) reads
            ' False.
            Plc.SetBytes("DB1 0 05")
            ' 04D2 hex is 1234, the Speed word at offset 2.
            Plc.SetBytes("DB1 2 04D2")
            Plc.SetBytes("DB1 4 40490FDB")
            ' 0001E240 hex is 123456 ms, which Time shows as 0:0:2:3.456, that is two minutes and
            ' 3.456 seconds.
            Plc.SetBytes("DB1 8 0001E240")
            Plc.SetBytes("DB1 12 4142433132")
            ' These four bytes are two words: 2000 hex is 8192, the Date at 17 counted in days
            ' after 1/1/1990, and 0007 is the Count at 19.
            Plc.SetBytes("DB1 17 20000007")
            Plc.SetBytes("DB1 21 2058595A")
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            ' The offsets run back to back: the 5-byte Name at 12 ends at 16, Day fills 17 and 18,
            ' Count 19 and 20, and the 4-byte Code 21 to 24.
            P.LoadSettings_ = ProjectFile(Plc.Port, "B¶" & G1, Tag(G1, "DB1.DBX 0.0", "Run", "Boolean", "1"), Tag(G1, "DB1.DBX 0.1", "Stop", "Boolean", "1"),
                                          Tag(G1, "DB1.DBW 2", "Speed", "Usigned int16", "2"), Tag(G1, "DB1.DBD 4", "Total", "Floatpoint", "4"),
                                          Tag(G1, "DB1.DBD 8", "Elapsed", "Time", "4"), Tag(G1, "DB1.DBB 12", "Name", "String", "5"),
                                          Tag(G1, "DB1.DBW 17", "Day", "Date", "2"), Tag(G1, "DB1.DBW 19", "Count", "Signed int16", "2"),
                                          Tag(G1, "DB1.DBD 21", "Code", "String", "4"))
            ' Button24 is what starts the connection here, and Connected is checked only after all
            ' nine values have arrived.
            Form.Button24.PerformClick()

            Dim Expected() As String = {"True", "False", "1234", CStr(3.1415927F), "0:0:2:3.456", "ABC12", #1/1/1990#.AddDays(8192).ToShortDateString, "7", "XYZ"}
            Assert.True(Pump(Function() Seen.Values.Count = 9))
            Assert.Equal(Expected, Enumerable.Range(0, 9).Select(Function(i) Seen.Values(i)))
            Assert.Equal({True}, Seen.Connected)
            ' The same nine values must reach the control's grid in column 3 and Form1's own grid
            ' in column 5.
            Assert.Equal(Expected, P.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value))
            Assert.Equal(Expected, Form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(5).Value))
            Assert.Equal("True", Form.TextBox1.Text)

            ' 0929 hex is 2345, set with no reconnect, so only a later poll can bring it to tag 2.
            Plc.SetBytes("DB1 2 0929")
            Assert.True(Seen.Reads(2, "2345"))
            Assert.Equal("2345", P.DataGridView1.Rows(2).Cells(3).Value)
            ' Button25 ends the link, so one False follows the single True.
            Form.Button25.PerformClick()
            Assert.Equal({True, False}, Seen.Connected)
        End Using
    End Sub

    <Fact>
    Public Sub WritesThroughValueAndTheGridReachThePlcAndReadBack()
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            ' The date text follows the current culture, so the written and the read strings share
            ' one format.
            Dim Day As String = #5/17/2020#.ToShortDateString
            ' Each type, the text Value_ is given and the text read back.
            Dim Writes(,) As String = {{"DB1.DBX 0.1", "Boolean", "1", "True"}, {"DB1.DBB 1", "Signed int8", "-5", "-5"},
                                       {"DB1.DBW 2", "Signed int16", "-1234", "-1234"}, {"DB1.DBW 4", "Counter", "123", "123"},
                                       {"DB1.DBW 6", "Simatic Time", "0:1:40", "0:1:40.0"}, {"DB1.DBD 8", "Signed int32", "-100000", "-100000"},
                                       {"DB1.DBD 12", "Floatpoint", "2.5", CStr(2.5F)}, {"DB1.DBD 16", "Time", "-1:2:3:4.05", "-1:2:3:4.050"},
                                       {"DB1.DBD 20", "Time Of Day", "12:34:56.789", "12:34:56.789"}, {"DB1.DBW 24", "Date", Day, Day},
                                       {"DB1.DBB 26", "String", "HI", "HI"}, {"DB1.DBD 32", "Time Of Day", "1:2:3.045", "1:2:3.045"},
                                       {"DB1.DBW 36", "Simatic Time", "0:0:1.05", "0:0:1.050"}, {"DB1.DBB 30", "Usigned int8", "0", "200"}}
            ' Fourteen rows, so Last is 13, the Usigned int8 at DBB 30.
            Dim Last As Integer = Writes.GetLength(0) - 1
            Dim Lines As New List(Of String) From {"B¶" & G1}
            For i As Integer = 0 To Last
                ' Only the String row gets a length, 4, so it covers bytes 26 to 29 and stops
                ' before the byte at 30.
                Lines.Add(Tag(G1, Writes(i, 0), "T" & i, Writes(i, 1), If(Writes(i, 1) = "String", "4", "")))
            Next
            ' Bit 0.0 is set while T0 addresses bit 0.1, so T0 starts out False and its later True
            ' can only come from the write.
            Plc.SetBytes("DB1 0 01")
            P.LoadSettings_ = ProjectFile(Plc.Port, Lines.ToArray)
            P.Connect.PerformClick()
            Assert.True(Pump(Function() Seen.Values.Count = Writes.GetLength(0)))

            ' Every tag but the last is written through the Value_ property.
            For i As Integer = 0 To Last - 1
                P.Value_(i) = Writes(i, 2)
            Next
            ' The last one as a user types it into the Write Value column, more times than there are tags.
            For v As Integer = 199 - Last To 200
                EditCell(P, 4, Last, v)
                Assert.True(Seen.Reads(Last, v), "grid write " & v & " read back as " & Seen.Values(Last))
            Next
            ' Read-back text can differ from what was written: "0:1:40" returns as "0:1:40.0" and
            ' "-1:2:3:4.05" as "-1:2:3:4.050".
            For i As Integer = 0 To Last
                Assert.True(Seen.Reads(i, Writes(i, 3)), Writes(i, 1) & " read back as " & Seen.Values(i))
            Next
            Assert.Equal("True", Seen.Values(0))
            ' Row 11 of the full tag table is the second Time Of Day at DBD 32, and its column 7
            ' must hold the read-back text.
            Assert.Equal("1:2:3.045", P.DataGridView2.Rows(11).Cells(7).Value)
            Assert.Empty(Seen.SetErrors)
            Assert.True(Plc.Printed("Write request"))
            P.DisConnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub GridWriteTypedWhileTheLastIsUnderWayIsWrittenToo()
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            P.LoadSettings_ = ProjectFile(Plc.Port, "B¶" & G1, Tag(G1, "DB1.DBW 2", "Speed", "Usigned int16", "2"))
            ' A poll a second apart leaves the first write's answer unread while the second is typed.
            P.PollInterval_ = 1000
            P.Connect.PerformClick()
            Assert.True(Seen.Reads(0, "0"))
            EditCell(P, 4, 0, "11")
            Assert.True(Pump(Function() Plc.Printed("Write request")))
            EditCell(P, 4, 0, "12")
            ' The second edit must not be lost behind the first: 12, not 11, has to be what reads
            ' back.
            Assert.True(Seen.Reads(0, "12"), "read back as " & Seen.Values(0))
            P.DisConnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub TagInAMissingDbOrWithNoAddressGetsReadErrWhileTheOthersAreRead()
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            ' Group 1 holds Speed, then MW X, DBX.DBW 2, "M 5" with no name or type, and MW with
            ' an offset beyond the Int32 range; the DB9 tag is in Group 2.
            P.LoadSettings_ = ProjectFile(Plc.Port, "B¶" & G1, "B¶Group 2'Cycle 1", Tag(G1, "DB1.DBW 2", "Speed", "Usigned int16", "2"),
                                          Tag(G1, "MW X", "Word", "Usigned int16", "2"), Tag(G1, "DBX.DBW 2", "Db", "Usigned int16", "2"),
                                          Tag(G1, "M 5", "", ""), Tag(G1, "MW 99999999999", "Big", "Usigned int16", "2"),
                                          Tag("Group 2'Cycle 1", "DB9.DBW 0", "Missing", "Usigned int16", "2"))
            ' Only Group 1 is on screen, so the tag in DB9 has no row there; Insert leaves an empty
            ' row after Speed, and "M 5" is filled as Boolean with no bit.
            ClickNode(P, P.TreeView1.Nodes(0).Nodes(0))
            ' Row 1 holds MW X, so Insert puts the blank row between Speed and it.
            P.DataGridView1.CurrentCell = P.DataGridView1.Rows(1).Cells(0)
            P.Insert.PerformClick()
            P.Connect.PerformClick()
            ' After the insert, ids 1 to 6 are the blank row, the four bad addresses and the DB9
            ' tag, and each must report a read error.
            Assert.True(Pump(Function() {1, 2, 3, 4, 5, 6}.All(Function(r) Seen.ReadErrors.Contains(r))))
            Assert.Equal("Boolean", P.DataGridView1.Rows(4).Cells(2).Value)
            ' M 5 has no bit, so writing True to it must raise SetErr for id 4.
            P.Value_(4) = "True"
            Assert.True(Pump(Function() Seen.SetErrors.Contains(4)))
            ' 0010 hex is 16; reading it after the errors shows that Speed is still polled.
            Plc.SetBytes("DB1 2 0010")
            Assert.True(Seen.Reads(0, "16"))
            Assert.Equal("16", P.DataGridView1.Rows(0).Cells(3).Value)
            ' Read errors on single tags leave the link up, so Connected holds only the first
            ' True.
            Assert.Equal({True}, Seen.Connected)
            P.DisConnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub GroupsOfDifferentCyclesAreBothRead()
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            ' Three groups on two cycles, each tag in its own area: DB1, M and Q.
            P.LoadSettings_ = ProjectFile(Plc.Port, "B¶" & G1, "B¶Group 2'Cycle 3", "B¶Group 3'Cycle 1", Tag(G1, "DB1.DBW 0", "A", "Usigned int16", "2"),
                                          Tag("Group 2'Cycle 3", "MW 10", "B", "Usigned int16", "2"), Tag("Group 3'Cycle 1", "QB 3", "C", "Usigned int8", "1"))
            P.Connect.PerformClick()
            ' The values are set after connecting, so each one must arrive through a later poll of
            ' its own group.
            Plc.SetBytes("DB1 0 0001")
            Plc.SetBytes("M 10 0002")
            Plc.SetBytes("Q 3 03")
            ' And, unlike AndAlso, evaluates all three calls, so every check runs even when an
            ' earlier one fails.
            Assert.True(Seen.Reads(0, "1") And Seen.Reads(1, "2") And Seen.Reads(2, "3"))
            P.DisConnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub LostPlcTurnsTheStationSalmonAndAutoStartReconnects()
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            P.LoadSettings_ = ProjectFile(Plc.Port, "B¶" & G1, Tag(G1, "DB1.DBW 0", "A", "Usigned int16", "2"))
            ' Button10 turns AutoStart_ on; the second click near the end turns it off again.
            Form.Button10.PerformClick()
            Assert.True(P.AutoStart_)
            P.Connect.PerformClick()
            Assert.True(Pump(Function() Seen.Connected.Contains(True)))

            ' Stopping Plc must show as a lost link: a False in Connected, the station node in
            ' Salmon and its name in PlcErrorList_.
            Plc.Stop()
            Assert.True(Pump(Function() Seen.Connected.Contains(False)))
            Assert.Equal(Color.Salmon, P.TreeView1.Nodes(0).BackColor)
            Assert.Equal({"Station 1"}, P.PlcErrorList_())

            ' With AutoStart_ on, restarting Plc alone brings Connected back to True and the node
            ' back to White, with no click on Connect.
            Plc.Start()
            Assert.True(Pump(Function() Seen.Connected.Last))
            Assert.Equal(Color.White, P.TreeView1.Nodes(0).BackColor)
            Form.Button10.PerformClick()
            P.DisConnect.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub DemoLimitRaisesTimeOutAndDisconnectsAndAWrongKeyChangesNothing()
        Using Plc As New Plc("1"), Form As ProfinetExample2005.Form1 = ShowForm1()
            Dim P As Profinet.Profinet = Form.Profinet1
            Dim Seen As New Events(P)
            P.LoadSettings_ = ProjectFile(Plc.Port, "B¶" & G1, Tag(G1, "DB1.DBW 0", "A", "Usigned int16", "2"))
            ' AutoStart_ is on so that the last checks can show that the time-out clears it.
            P.AutoStart_ = True
            P.Licence_("Owner") = "123-456-789"
            P.Connect.PerformClick()
            Assert.True(Pump(Function() Seen.Connected.Contains(True)))

            ' The counter as an hour of polls at 50 ms leaves it.
            Dim Counter As Reflection.FieldInfo = GetType(Profinet.Profinet).GetField("TimeOutCnt", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Assert.NotEqual(-1, Counter.GetValue(P))
            ' 72000 is 3600 seconds divided by 0.05 seconds.
            Counter.SetValue(P, 72000)
            Dim Box As Boolean
            ' The box shown at the time-out is closed in the handler, and Box records that it
            ' appeared.
            WithDialog(Sub() Pump(Function() Seen.TimeOuts = 1), Sub(Dialog)
                                                                   Box = True
                                                                   Dialog.Close()
                                                               End Sub)
            Assert.True(Box)
            ' One True, then one False: the time-out ends the link, and with AutoStart_ and
            ' Connect_ both False nothing reconnects.
            Assert.Equal({True, False}, Seen.Connected)
            Assert.False(P.AutoStart_)
            Assert.False(P.Connect_)
        End Using
    End Sub
End Class
