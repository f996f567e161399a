Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

' Every test drives Windows Forms on its own thread's message loop: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Helpers

    ''' <summary>Form1 shown, as the example program starts it.</summary>
    Public Function ShowForm1() As ProfinetExample2005.Form1
        Dim Form As New ProfinetExample2005.Form1
        Form.Show()
        Application.DoEvents()
        Return Form
    End Function

    ''' <summary>Pumps the message loop until Done holds or Seconds pass; returns Done.</summary>
    Public Function Pump(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Double = 10) As Boolean
        Dim Deadline As DateTime = Now.AddSeconds(Seconds)
        While Now < Deadline
            Application.DoEvents()
            If Done() Then Return True
            Thread.Sleep(5)
        End While
        Return Done()
    End Function

    ''' <summary>Runs Act, and hands the modal dialog that it opens to Answer, which closes it.</summary>
    Public Sub WithDialog(ByVal Act As Action, ByVal Answer As Action(Of Form))
        Dim Timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler Timer.Tick, Sub()
                                   Dim Dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                                   If Dialog Is Nothing Then Exit Sub
                                   Timer.Stop()
                                   Answer(Dialog)
                               End Sub
        Timer.Start()
        Act()
        Timer.Stop()
    End Sub

    ''' <summary>Raises an event of a control the way Windows Forms does, through its On... method.</summary>
    Public Sub Raise(ByVal Target As Object, ByVal Method As String, ByVal e As EventArgs)
        Target.GetType.GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
                                 Nothing, {e.GetType}, Nothing).Invoke(Target, {e})
    End Sub

    ''' <summary>A mouse click on a tree node, as the user makes it.</summary>
    Public Sub ClickNode(ByVal Control As Profinet.Profinet, ByVal Node As TreeNode, Optional ByVal Button As MouseButtons = MouseButtons.Left)
        Raise(Control.TreeView1, "OnMouseUp", New MouseEventArgs(Button, 1, Node.Bounds.X + 2, Node.Bounds.Y + 2, 0))
        Control.GroupMenu.Close()
    End Sub

    ''' <summary>Ends an edit of DataGridView1's cell (Column, Row) as the user does: the value typed, then Enter.</summary>
    Public Sub EditCell(ByVal Control As Profinet.Profinet, ByVal Column As Integer, ByVal Row As Integer, ByVal Value As String)
        Control.DataGridView1.CurrentCell = Control.DataGridView1.Rows(Row).Cells(Column)
        Control.DataGridView1.Rows(Row).Cells(Column).Value = Value
        Raise(Control.DataGridView1, "OnCellEndEdit", New DataGridViewCellEventArgs(Column, Row))
    End Sub

    ''' <summary>A project file as Kaydet writes it: the root node at 127.0.0.1:Port, then Lines.</summary>
    Public Function ProjectFile(ByVal Port As Integer, ByVal ParamArray Lines() As String) As String
        Dim Name As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".pnt")
        File.WriteAllLines(Name, {"D¶1¶1¶1¶1¶1¶1¶", "A¶Station 1,127.0.0.1," & Port & ",20,1,2000"}.Concat(Lines), Text.Encoding.UTF8)
        Return Name
    End Function

    ''' <summary>A project file's Tag line: Group is the group node's text, "Name'Cycle n".</summary>
    Public Function Tag(ByVal Group As String, ByVal Address As String, ByVal Name As String, ByVal Type As String, Optional ByVal Length As String = "") As String
        Return "Tag¶¶" & Group.Replace("'", "¶") & "¶" & Address & "¶" & Name & "¶" & Type & "¶¶¶" & Length
    End Function

    Public Function FreePort() As Integer
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
    End Function
End Module

''' <summary>The PLC stand-in (stubs/plc) on 127.0.0.1, started and stopped by a test.</summary>
Public Class Plc
    Implements IDisposable

    Public ReadOnly Port As Integer
    Private ReadOnly Dbs As String
    Private Node As Process
    Private ReadOnly Lines As New List(Of String)

    Public Sub New(ByVal Dbs As String, Optional ByVal Port As Integer = 0)
        Me.Dbs = Dbs
        Me.Port = If(Port = 0, FreePort(), Port)
        Start()
    End Sub

    Public Sub Start()
        Dim Folder As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(Folder, "stubs", "plc", "plc.js"))
            Folder = Path.GetDirectoryName(Folder.TrimEnd(Path.DirectorySeparatorChar))
        End While
        Node = New Process With {.StartInfo = New ProcessStartInfo("node", "plc.js --port " & Port & " --db " & Dbs) With {
            .WorkingDirectory = Path.Combine(Folder, "stubs", "plc"), .UseShellExecute = False,
            .RedirectStandardInput = True, .RedirectStandardOutput = True}}
        AddHandler Node.OutputDataReceived, Sub(sender, e)
                                                If e.Data Is Nothing Then Exit Sub
                                                SyncLock Lines
                                                    Lines.Add(e.Data)
                                                End SyncLock
                                            End Sub
        Node.Start()
        Node.BeginOutputReadLine()
        Assert.True(Pump(Function() Printed("listening")), "the PLC stand-in did not start")
    End Sub

    ''' <summary>Whether the stand-in printed a line that holds Text.</summary>
    Public Function Printed(ByVal Text As String) As Boolean
        SyncLock Lines
            Return Lines.Any(Function(l) l.Contains(Text))
        End SyncLock
    End Function

    ''' <summary>Sets bytes in the stand-in's memory, e.g. "DB1 2 04D2".</summary>
    Public Sub SetBytes(ByVal Line As String)
        Node.StandardInput.WriteLine(Line)
        Assert.True(Pump(Function() Printed("set " & Line)))
    End Sub

    Public Sub [Stop]()
        Node.Kill()
        Node.WaitForExit()
        SyncLock Lines
            Lines.Clear()
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Node.HasExited Then [Stop]()
    End Sub
End Class

''' <summary>What a control raises: the last value of each tag, read and write errors, connection states.</summary>
Public Class Events
    Public ReadOnly Values As New Dictionary(Of UInteger, String)
    Public ReadOnly ReadErrors As New List(Of UInteger)
    Public ReadOnly SetErrors As New List(Of UInteger)
    Public ReadOnly Connected As New List(Of Boolean)
    Public TimeOuts As Integer

    Public Sub New(ByVal P As Profinet.Profinet)
        AddHandler P.ReadValue_, Sub(sender, TagId, Value) Values(TagId) = Value
        AddHandler P.ReadErr_, Sub(sender, TagId) ReadErrors.Add(TagId)
        AddHandler P.SetErr_, Sub(sender, TagId) SetErrors.Add(TagId)
        AddHandler P.Connected_, Sub(sender, Status) Connected.Add(Status)
        AddHandler P.TimeOut_, Sub(sender) TimeOuts += 1
    End Sub

    ''' <summary>Waits until tag TagId is read as Value.</summary>
    Public Function Reads(ByVal TagId As UInteger, ByVal Value As String) As Boolean
        Return Pump(Function() Values.ContainsKey(TagId) AndAlso Values(TagId) = Value)
    End Function
End Class
