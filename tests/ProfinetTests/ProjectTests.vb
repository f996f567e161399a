' The jobs that run without a PLC, through the control as Form1 holds it.
Public Class ProjectTests

    ''' <summary>
    ''' Index counts the groups under the first station node, and an index past the last group
    ''' throws.
    ''' </summary>
    Private Shared Function Group(ByVal P As Profinet.Profinet, ByVal Index As Integer) As TreeNode
        Return P.TreeView1.Nodes(0).Nodes(Index)
    End Function

    <Fact>
    Public Sub NewProjectEmptiesTreeGridsAndFileName()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        ' Port 102 is only written into the file, and no test in this class connects.
        P.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1", Tag("Group 1'Cycle 1", "MW 2", "Speed", "Usigned int16"))
        Assert.Equal(1, P.DataGridView2.RowCount)

        ' New has to clear the tree, the full table and the file name together.
        P.NewButton.PerformClick()

        Assert.Equal(0, P.TreeView1.Nodes.Count)
        Assert.Equal(0, P.DataGridView2.RowCount)
        Assert.Equal("", P.FileName_)
    End Sub

    <Fact>
    Public Sub NetPropertiesDialogWritesTheRootAndSettersRewriteItFieldByField()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        ' The dialog opens with Station 1 on port 102, and only the address and the time-out are
        ' changed before OK.
        WithDialog(Sub() P.Network.PerformClick(),
                   Sub(Dialog)
                       Dim N As Profinet.NetProperties = Dialog
                       Assert.Equal("Station 1", N.TextBox2.Text)
                       Assert.Equal(102, N.NumericUpDown1.Value)
                       N.TextBox1.Text = "127.0.0.1"
                       N.NumericUpDown4.Value = 3000
                       N.OK_Button.PerformClick()
                   End Sub)
        ' The root text lists the name, address, port, poll interval, slot and time-out, with 50
        ' and 1 kept as the dialog had them.
        Assert.Equal("Station 1,127.0.0.1,102,50,1,3000", P.TreeView1.Nodes(0).Text)

        ' Each setter rewrites its own field of the root text and leaves the slot and time-out as
        ' they were.
        P.PlcName_ = "Press"
        P.PlcIpAddress__ = "127.0.0.2"
        P.PlcPortAddress_ = 10102
        P.PollInterval_ = 100
        Assert.Equal("Press,127.0.0.2,10102,100,1,3000", P.TreeView1.Nodes(0).Text)

        ' A root of four fields, loaded from a file, gets slot 1 and time-out 5000.
        Dim Name As String = ProjectFile(0)
        File.WriteAllText(Name, File.ReadAllText(Name).Replace("127.0.0.1,0,20,1,2000", "127.0.0.1,102,20"))
        P.LoadSettings_ = Name
        ' Renaming makes the control write the root back, which shows the slot and time-out it
        ' filled in.
        P.PlcName_ = "Old"
        Assert.Equal("Old,127.0.0.1,102,20,1,5000", P.TreeView1.Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub GroupsAreAddedRenamedRecycledAndDeleted()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        ' Accepting the dialog unchanged creates the station root that the groups hang from.
        WithDialog(Sub() P.Network.PerformClick(), Sub(Dialog) CType(Dialog, Profinet.NetProperties).OK_Button.PerformClick())
        ClickNode(P, P.TreeView1.Nodes(0), MouseButtons.Right)
        ' Each AddGroup names the next group in number order and gives it cycle 1.
        P.AddGroup.PerformClick()
        P.AddGroup.PerformClick()
        Assert.Equal({"Group 1'Cycle 1", "Group 2'Cycle 1"}, P.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

        ' A tag in Group 1, pushed into the table by a click elsewhere.
        ClickNode(P, Group(P, 0))
        P.DataGridView1.Rows.Add()
        EditCell(P, 0, 0, "MW 2")
        ClickNode(P, P.TreeView1.Nodes(0))

        ' A right-click on a group loads its name and cycle into NameSec and CycleSec, where Enter
        ' applies them.
        ClickNode(P, Group(P, 0), MouseButtons.Right)
        P.NameSec.Text = "Motors"
        Raise(P.NameSec, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        P.CycleSec.Text = "5"
        Raise(P.CycleSec, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal("Motors'Cycle 5", Group(P, 0).Text)
        ' Renaming also rewrites the group and cycle columns of that group's tag in the full
        ' table.
        Assert.Equal("Motors", P.DataGridView2.Rows(0).Cells(1).Value)
        Assert.Equal("Cycle 5", P.DataGridView2.Rows(0).Cells(2).Value)

        ' A taken name is refused; an illegal character is refused and reported.
        P.NameSec.Text = "Group 2"
        Raise(P.NameSec, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Equal(Color.Salmon, P.NameSec.BackColor)
        Dim Message As String = Nothing
        AddHandler P.GenericErr_, Sub(sender, Text) Message = Text
        P.NameSec.Text = "A,B"
        ' The illegal name also shows a dialog, which is closed so that the test can go on.
        WithDialog(Sub() Raise(P.NameSec, "OnKeyDown", New KeyEventArgs(Keys.Enter)), Sub(Dialog) Dialog.Close())
        Assert.Equal(", Illegal Character", Message)
        Assert.Equal("Motors'Cycle 5", Group(P, 0).Text)

        ' A cycle that Enter takes is taken too when the box loses the focus.
        P.CycleSec.Text = "500"
        ' Validated is raised on its own, with no Enter, to show that leaving the box applies the
        ' cycle.
        Raise(P.CycleSec, "OnValidated", EventArgs.Empty)
        Assert.Equal("Motors'Cycle 500", Group(P, 0).Text)

        ClickNode(P, Group(P, 0), MouseButtons.Right)
        ' Deleting the group takes its one tag out of the full table as well.
        P.DeleteGroup.PerformClick()
        Assert.Equal({"Group 2'Cycle 1"}, P.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal(0, P.DataGridView2.RowCount)
    End Sub

    <Fact>
    Public Sub HataKontrolNormalisesAddressesFillsDefaultsAndFlagsErrors()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        P.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1")
        ClickNode(P, Group(P, 0))
        Dim Grid As DataGridView = P.DataGridView1
        Grid.Rows.Add()
        ' The lower-case address with no space becomes "MW 4", and the empty cells get Tag_1,
        ' Usigned int16, 0 and a length of 2 in column 5.
        EditCell(P, 0, 0, "mw4")
        Assert.Equal({"MW 4", "Tag_1", "Usigned int16", "0"}, {0, 1, 2, 3}.Select(Function(c) CStr(Grid.Rows(0).Cells(c).Value)))
        Assert.Equal(2, Grid.Rows(0).Cells(5).Value)

        Grid.Rows.Add()
        Grid.Rows(1).Cells(0).Value = "MB 1"
        Grid.Rows(1).Cells(2).Value = "Usigned int8"
        ' A name with a leading space is flagged as empty and not taken.
        EditCell(P, 1, 1, " Count")
        Assert.Equal("Tag Name Empty!", Grid.Rows(1).Cells(1).ErrorText)
        Grid.Rows(1).Cells(1).Value = "Count"

        Grid.Rows.Add()
        Grid.Rows(2).Cells(0).Value = "MB 2"
        ' Tag_1 is already the name on row 0, so the copy is flagged on the name cell.
        EditCell(P, 1, 2, "Tag_1")
        Assert.Equal("Same Tag name detection!", Grid.Rows(2).Cells(1).ErrorText)
        Grid.Rows(2).Cells(1).Value = "Other"

        Grid.Rows.Add()
        Grid.Rows(3).Cells(1).Value = "Bad"
        EditCell(P, 0, 3, "XY 1")
        Assert.Equal("Wrong Adress!", Grid.Rows(3).Cells(0).ErrorText)

        Grid.Rows.Add()
        Grid.Rows(4).Cells(0).Value = "db1.dbw6"
        Grid.Rows(4).Cells(1).Value = "Speed"
        Grid.Rows(4).Cells(2).Value = "Signed int16"
        ' 40000 is above 32767, the largest Signed int16, so the value cell is flagged while the
        ' address is still tidied with no error.
        EditCell(P, 4, 4, "40000")
        Assert.Equal("Wrong Value!", Grid.Rows(4).Cells(4).ErrorText)
        Assert.Equal({"DB1.DBW 6", ""}, {Grid.Rows(4).Cells(0).Value, Grid.Rows(4).Cells(0).ErrorText})

        Grid.Rows.Add()
        Grid.Rows(5).Cells(1).Value = "Flag"
        Grid.Rows(5).Cells(2).Value = "Usigned int16"
        ' A bit address with a word type flags the type cell, not the address.
        EditCell(P, 0, 5, "M 0.1")
        Assert.Equal("Wrong value type!", Grid.Rows(5).Cells(2).ErrorText)

        ' A String row with no length, start or write value keeps its address and gets length 1.
        Grid.Rows.Add()
        Grid.Rows(6).Cells(1).Value = "Text"
        Grid.Rows(6).Cells(2).Value = "String"
        EditCell(P, 0, 6, "DB1.DBB 10")
        Assert.Equal({"", "1"}, {Grid.Rows(6).Cells(0).ErrorText, CStr(Grid.Rows(6).Cells(5).Value)})

        ' Two addresses that throw in one pass are both flagged.
        Grid.Rows.Add()
        Grid.Rows(7).Cells(0).Value = "M 5"
        Grid.Rows.Add()
        EditCell(P, 0, 8, "M 6")
        Assert.Equal({"Wrong Adress!", "Wrong Adress!"}, {Grid.Rows(7).Cells(0).ErrorText, Grid.Rows(8).Cells(0).ErrorText})
    End Sub

    <Fact>
    Public Sub RowsAreInsertedCopiedPastedAndDeleted()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        P.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1", Tag("Group 1'Cycle 1", "MW 2", "Speed", "Usigned int16"),
                                      Tag("Group 1'Cycle 1", "MW 4", "Level", "Usigned int16"))
        ClickNode(P, Group(P, 0))
        Dim Grid As DataGridView = P.DataGridView1
        ' Two tags give three rows.
        Assert.Equal(3, Grid.RowCount)

        Grid.CurrentCell = Grid.Rows(1).Cells(0)
        ' Insert puts an empty row at the current row and pushes Level down to row 2.
        P.Insert.PerformClick()
        Assert.Equal({"Speed", Nothing, "Level"}, {0, 1, 2}.Select(Function(r) Grid.Rows(r).Cells(1).Value))

        Grid.ClearSelection()
        Grid.Rows(0).Selected = True
        P.CopyToolStripMenuItem.PerformClick()
        Grid.CurrentCell = Grid.Rows(3).Cells(0)
        ' Pasting row 0 at row 3 adds 1 to the name, so Speed becomes Speed1 and names stay
        ' unique.
        P.PasteToolStripMenuItem.PerformClick()
        Assert.Equal("Speed1", Grid.Rows(3).Cells(1).Value)
        ' The full table keeps the grid's order, with the blank row in it.
        Assert.Equal({"Speed", Nothing, "Level", "Speed1"}, P.DataGridView2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(4).Value))

        Grid.ClearSelection()
        Grid.Rows(0).Selected = True
        ' Deleting the selected row 0 takes Speed out of the full table too.
        P.DeleteToolStripMenuItem.PerformClick()
        Assert.Equal({Nothing, "Level", "Speed1"}, P.DataGridView2.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(4).Value))
    End Sub

    <Fact>
    Public Sub SaveAsOpenSaveSettingsAndLoadSettingsKeepTheProject()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        P.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1", Tag("Group 1'Cycle 1", "DB1.DBD 0", "Total", "Floatpoint"),
                                      "B¶Group 2'Cycle 4", Tag("Group 2'Cycle 4", "DB2.DBB 10", "Name", "String", "8"))
        ' A fresh name in the temp folder keeps separate runs from sharing a file.
        Dim Name As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".pnt")
        P.SaveFileDialog1.FileName = Name
        ' The dialog's accept button confirms the name already set on SaveFileDialog1.
        WithDialog(Sub() P.SaveAs.PerformClick(), Sub(Dialog) Dialog.AcceptButton.PerformClick())
        Assert.Equal(Name, P.FileName_)

        P.NewButton.PerformClick()
        P.OpenFileDialog1.FileName = Name
        WithDialog(Sub() P.OpenButton.PerformClick(), Sub(Dialog) Dialog.AcceptButton.PerformClick())
        ' The reopened tag list, joined into one string, is the reference for the copy.
        Dim Saved As String = String.Join("|", CType(P.TagList_(), String(,)).Cast(Of String))
        Assert.Equal({"Group 1'Cycle 1", "Group 2'Cycle 4"}, P.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

        Dim Copy As String = Name & ".pnt"
        P.SaveSettings_(Copy)
        Dim Other As Profinet.Profinet = ShowForm1().Profinet1
        ' A second control that loads the copy must give the same tag list and take the copy's
        ' path as its file name.
        Other.LoadSettings_ = Copy
        Assert.Equal(Saved, String.Join("|", CType(Other.TagList_(), String(,)).Cast(Of String)))
        Assert.Equal(Copy, Other.FileName_)

        ' The C line under a second station's group.
        Dim Two As String = ProjectFile(102, "B¶Group 1'Cycle 1", "A¶Station 2,127.0.0.1,102,20,1,2000", "B¶Group 2'Cycle 1", "C¶Sub")
        ' Loading a file with two stations shows a dialog, which is closed here.
        WithDialog(Sub() Other.LoadSettings_ = Two, Sub(Dialog) Dialog.Close())
        ' Nodes(1) is Station 2, and its first group holds the Sub node three levels down.
        Assert.Equal("Sub", Other.TreeView1.Nodes(1).Nodes(0).Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub ViewSwitchesFlipAndAreSavedWithTheProject()
        Dim Form As ProfinetExample2005.Form1 = ShowForm1()
        Dim P As Profinet.Profinet = Form.Profinet1
        P.LoadSettings_ = ProjectFile(102)
        ' Each button flips one of the six view switches, here from True to False.
        For Each Button As Button In {Form.Button1, Form.Button2, Form.Button3, Form.Button4, Form.Button5, Form.Button6}
            Button.PerformClick()
        Next
        Assert.Equal({False, False, False, False, False, False}, {P.FileMenu_, P.ConnectButton_, P.ToolStrip_, P.StatusStrip_, P.TreeviewMenu_, P.DataGridMenu_})
        ' With menus, tool strip and status strip all hidden, the split container takes the
        ' control's whole height.
        Assert.Equal(P.Height, P.SplitContainer1.Height)

        Dim Name As String = ProjectFile(102)
        ' Saving, then loading into a second control, must carry all six switches.
        P.SaveSettings_(Name)
        Dim Other As Profinet.Profinet = ShowForm1().Profinet1
        Other.LoadSettings_ = Name
        Assert.Equal({False, False, False, False, False, False}, {Other.FileMenu_, Other.ConnectButton_, Other.ToolStrip_, Other.StatusStrip_, Other.TreeviewMenu_, Other.DataGridMenu_})
    End Sub

    <Fact>
    Public Sub TagListGroupListAndGroupCycle()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        P.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1", Tag("Group 1'Cycle 1", "MW 2", "Speed", "Usigned int16", "2"),
                                      "B¶Group 2'Cycle 5", Tag("Group 2'Cycle 5", "DB1.DBX 0.3", "Run", "Boolean", "1"))
        Dim Tags(,) As String = P.TagList_()
        ' The tag list has one column per tag and eight rows of fields.
        Assert.Equal({8, 2}, {Tags.GetLength(0), Tags.GetLength(1)})
        ' Row 1 holds the group name without its cycle, rows 3 to 5 the address, name and type,
        ' and row 7 the length.
        Assert.Equal({"Group 2", "DB1.DBX 0.3", "Run", "Boolean", "1"}, {Tags(1, 1), Tags(3, 1), Tags(4, 1), Tags(5, 1), Tags(7, 1)})
        ' Each group becomes ",name,cycle", in tree order.
        Assert.Equal({",Group 1,1", ",Group 2,5"}, P.CreateGroupList())

        ' 20000 is cut to 10000, and the group's node text shows the same cut value.
        P.GroupCycle_("Group 2") = 20000
        Assert.Equal(10000, P.GroupCycle_("Group 2"))
        Assert.Equal("Group 2'Cycle 10000", Group(P, 1).Text)
        ' An unknown group name gives 0 and no error.
        Assert.Equal(0, P.GroupCycle_("Group 9"))
    End Sub

    <Fact>
    Public Sub ValueSetWhileDisconnectedRaisesSetErr()
        Dim P As Profinet.Profinet = ShowForm1().Profinet1
        P.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1", Tag("Group 1'Cycle 1", "MW 2", "Speed", "Usigned int16"))
        Dim Events As New List(Of String)
        AddHandler P.ReadValue_, Sub(sender, TagId, Value) Events.Add("ReadValue " & TagId & " " & Value)
        AddHandler P.SetErr_, Sub(sender, TagId) Events.Add("SetErr " & TagId)
        ' With no link, setting a value reports an empty ReadValue_ first and then SetErr_, and
        ' the value cell stays empty.
        P.Value_(0) = "7"
        Assert.Equal({"ReadValue 0 ", "SetErr 0"}, Events)
        Assert.Equal("", P.DataGridView2.Rows(0).Cells(7).Value)
    End Sub

    <Fact>
    Public Sub Form1FillsTheTagListOfEveryTag()
        Dim Form As ProfinetExample2005.Form1 = ShowForm1()
        Form.Profinet1.LoadSettings_ = ProjectFile(102, "B¶Group 1'Cycle 1", "B¶Group 2'Cycle 2",
                                                   Tag("Group 1'Cycle 1", "MW 2", "A", "Usigned int16"), Tag("Group 1'Cycle 1", "MW 4", "B", "Usigned int16"),
                                                   Tag("Group 2'Cycle 2", "MW 6", "C", "Usigned int16"), Tag("Group 2'Cycle 2", "MW 8", "D", "Usigned int16"))
        Dim Shown As Boolean
        ' Button26 must fill the lists without any dialog, so Shown stays False.
        WithDialog(Sub() Form.Button26.PerformClick(), Sub(Dialog)
                                                           Shown = True
                                                           Dialog.Close()
                                                       End Sub)
        Assert.False(Shown)
        ' All four tags from both groups fill Form1's grid.
        Assert.Equal({"A", "B", "C", "D"}, Form.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(3).Value))
        ' The combo box gets the group names without their cycles.
        Assert.Equal({"Group 1", "Group 2"}, Form.ComboBox1.Items.Cast(Of String))

        ' Net. Properties opens its dialog from the control Form1 holds.
        WithDialog(Sub() Form.Profinet1.Network.PerformClick(), Sub(Dialog) Dialog.Close())
    End Sub
End Class
