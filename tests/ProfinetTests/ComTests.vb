Imports Microsoft.Win32

' The COM wrapper, profinetcom, as a COM host uses it.
Public Class ComTests

    <Fact>
    Public Sub RegisterWritesTheControlKeysAndUnregisterRemovesThem()
        ' The name comes from ClassId while Register prints the key built from the type's GUID, so
        ' both must name the same CLSID.
        Dim Name As String = "CLSID\{" & Profinet_COM.profinetcom.ClassId.ToUpper & "}"
        ProfinetCOMExample.Program.Register(True)
        Assert.NotNull(Registry.ClassesRoot.OpenSubKey(Name & "\Control"))
        Assert.Equal("131457", Registry.ClassesRoot.OpenSubKey(Name & "\MiscStatus").GetValue(""))
        Assert.Equal("1.0", Registry.ClassesRoot.OpenSubKey(Name & "\Version").GetValue(""))
        ' TypeLib is an MD5-derived Guid formatted with "B", which wraps it in braces, so only the
        ' opening brace is checked.
        Assert.StartsWith("{", Registry.ClassesRoot.OpenSubKey(Name & "\TypeLib").GetValue(""))

        ' UnregisterControl deletes these four subkeys but leaves the CLSID key itself, so each
        ' subkey is checked separately.
        ProfinetCOMExample.Program.Register(False)
        For Each SubKey As String In {"Control", "MiscStatus", "TypeLib", "Version"}
            Assert.Null(Registry.ClassesRoot.OpenSubKey(Name & "\" & SubKey))
        Next
    End Sub

    <Fact>
    Public Sub ProfinetcomLoadsAProjectListsItsTagsAndRaisesReadValuecom()
        Using Plc As New Plc("1"), Host As New Form
            Dim Com As New Profinet_COM.profinetcom
            Host.Controls.Add(Com)
            Host.Show()
            Plc.SetBytes("DB1 2 04D2")
            ' Tag turns the apostrophe into ¶, so the tag line names the same group node as the
            ' "B" line.
            Com.LoadSettings_ = ProjectFile(Plc.Port, "B¶Group 1'Cycle 1", Tag("Group 1'Cycle 1", "DB1.DBW 2", "Speed", "Usigned int16", "2"))
            Dim Tags(,) As String = Com.TagList_()
            Assert.Equal({"DB1.DBW 2", "Speed"}, {Tags(3, 0), Tags(4, 0)})

            ' Negative values are ignored.
            Com.PollInterval_ = -1
            Com.PlcPortAddress_ = -5
            Assert.Equal({20, Plc.Port}, {Com.PollInterval_, Com.PlcPortAddress_})

            Dim Read As String = Nothing
            AddHandler Com.ReadValuecom, Sub(sender, TagId, Value) Read = TagId & " " & Value
            Com.Connect_ = True
            ' Tag id 0 is the project's first tag; Pump gives up after its default 10 seconds.
            Assert.True(Pump(Function() Read = "0 1234"))
            Com.Connect_ = False
        End Using
    End Sub
End Class
