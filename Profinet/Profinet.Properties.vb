' Exposes the settings and state of a PLC connection control as public properties and functions
' that read and write its own UI. The name, IP, port, poll time, CPU slot and timeout live in
' private fields and are mirrored into the text of the tree's first root node as one
' comma-separated line. Tag and group data come from the second grid, where cell 1 holds a group
' name and cell 2 holds text of the form "Cycle N". The Enabled state of the Connect and
' DisConnect buttons stands in for connection state and gates loading and group selection. The
' layout properties resize the split container around a 25-pixel tool strip and a 22-pixel status
' strip.
Imports System
Imports System.Collections.Concurrent
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports System.Net.Sockets
Imports System.Linq
Imports Microsoft.VisualBasic
Imports System.Reflection.Emit
Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' These six fields make up the root node text, in the order name, IP, port, poll time, slot,
    ''' timeout.
    ''' </summary>
    Private PlcName As String
    Private CpuSlot As Byte
    Private PlcIpAddress As String
    Private PlcPortAddress As UInt16
    Private PollTime As Integer
    Private TimeOutTime As Integer

    ''' <summary>
    ''' Signatures for the control's events; GenericErr_, raised below, carries a message string.
    ''' </summary>
    Public Delegate Sub Connected_EventHandler(ByVal sender As Object, ByVal Status As Boolean)
    Public Delegate Sub GenericErr_EventHandler(ByVal sender As Object, ByVal Message As String)
    Public Delegate Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Delegate Sub MouseDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseMoveEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseUpEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub ReadErr_EventHandler(ByVal sender As Object, ByVal TagId As UInteger)
    Public Delegate Sub ReadValue_EventHandler(ByVal sender As Object, ByVal TagId As UInteger, ByVal Value As String)
    Public Delegate Sub SetErr_EventHandler(ByVal sender As Object, ByVal TagId As UInteger)
    Public Delegate Sub TcpRcv()
    Public Delegate Sub TimeOut_EventHandler(ByVal sender As Object)

    ''' <summary>
    ''' Reading returns the last file name used. Writing an empty name does nothing, and nothing
    ''' happens unless Connect is enabled. NewButtonYrd runs before the name is stored, and a
    ''' missing file is reported through GenericErr_ instead of an exception.
    ''' </summary>
    Public Property LoadSettings_ As String
        Get
            Return FileName_
        End Get
        Set(ByVal value As String)
            If value = "" Then Exit Property
            If Connect.Enabled Then
                NewButtonYrd()
                FileName_ = value
                If My.Computer.FileSystem.FileExists(FileName_) Then KayitGetir() Else RaiseEvent GenericErr_(Me, "File not found!")
            End If
        End Set

    End Property
    ''' <summary>
    ''' Any exception from Kaydet is turned into a GenericErr_ event, so callers never see it
    ''' thrown. The file name is kept even when the save fails.
    ''' </summary>
    Public Sub SaveSettings_(ByVal value As String)
        If value = "" Then Exit Sub
        FileName_ = value
        Try
            Kaydet()
        Catch ex As Exception
            RaiseEvent GenericErr_(Me, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reading reports DisConnect.Enabled. A write acts only when it disagrees with the buttons:
    ''' True with Connect enabled runs MpiConnect, False with Connect disabled runs ConOff, and the
    ''' other two cases do nothing.
    ''' </summary>
    Public Property Connect_ As Boolean
        Get
            Return DisConnect.Enabled
        End Get
        Set(ByVal value As Boolean)
            If value = True And Connect.Enabled = True Then MpiConnect()
            If value = False And Connect.Enabled = False Then ConOff()

        End Set
    End Property
    ''' <summary>
    ''' Like the other setters below, this one rebuilds the whole root text from all six fields. If
    ''' the tree has no nodes, the value is dropped and the field keeps its old value.
    ''' </summary>
    Public Property PlcName_ As String
        Get
            Return PlcName
        End Get
        Set(ByVal value As String)
            If TreeView1.Nodes.Count > 0 Then
                PlcName = value
                TreeView1.Nodes(0).Text = PlcName & "," & PlcIpAddress & "," & PlcPortAddress & "," & PollTime & "," &
                                          CpuSlot & "," & TimeOutTime
            End If
        End Set
    End Property
    ''' <summary>
    ''' The UInt16 value is stored in an Integer field and is not range-checked.
    ''' </summary>
    Public Property PollInterval_ As UInt16
        Get
            Return PollTime
        End Get
        Set(ByVal value As UInt16)
            If TreeView1.Nodes.Count > 0 Then
                PollTime = value
                TreeView1.Nodes(0).Text = PlcName & "," & PlcIpAddress & "," & PlcPortAddress & "," & PollTime & "," & CpuSlot & "," & TimeOutTime
            End If
        End Set
    End Property
    Public Property PlcIpAddress__ As String

        Get
            Return PlcIpAddress
        End Get
        Set(ByVal value As String)
            If TreeView1.Nodes.Count > 0 Then
                PlcIpAddress = value
                TreeView1.Nodes(0).Text = PlcName & "," & PlcIpAddress & "," & PlcPortAddress & "," & PollTime & "," & CpuSlot & "," & TimeOutTime
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reading needs the tree to have a root node. Writing replaces the whole root text with the
    ''' value but does not update the name, port, poll, slot or timeout fields from it.
    ''' </summary>
    Public Property NetworkInfo_ As String

        Get
            Return TreeView1.Nodes(0).Text
        End Get
        Set(ByVal value As String)
            If TreeView1.Nodes.Count > 0 Then
                PlcIpAddress = value
                TreeView1.Nodes(0).Text = value
            End If
        End Set
    End Property
    Public Property PlcPortAddress_ As UInt16
        Get
            Return PlcPortAddress
        End Get
        Set(ByVal value As UInt16)
            If TreeView1.Nodes.Count > 0 Then
                PlcPortAddress = value
                TreeView1.Nodes(0).Text = PlcName & "," & PlcIpAddress & "," & PlcPortAddress & "," & PollTime & "," & CpuSlot & "," & TimeOutTime
            End If
        End Set
    End Property

    ''' <summary>
    ''' Under On Error Resume Next, a failing statement such as a missing selected node is skipped.
    ''' If a non-root node is selected while Connect is enabled, GroupGotur is called with its text
    ''' before the grid is read.
    ''' </summary>
    Public Function TagList_()
        On Error Resume Next
        If TreeView1.SelectedNode.Level >= 1 And Connect.Enabled Then

            GroupGotur(TreeView1.SelectedNode.Text)
        End If
        ' The result is an 8 by row-count string array. Rows 0 to 6 copy grid cells 0 to 6 and row
        ' 7 copies cell 13. With no grid rows, the second bound is -1, so the array is empty.
        Dim tagvalues(7, DataGridView2.RowCount - 1) As String
        For i As Integer = 0 To DataGridView2.RowCount - 1
            tagvalues(0, i) = DataGridView2.Rows(i).Cells(0).Value
            tagvalues(1, i) = DataGridView2.Rows(i).Cells(1).Value
            tagvalues(2, i) = DataGridView2.Rows(i).Cells(2).Value
            tagvalues(3, i) = DataGridView2.Rows(i).Cells(3).Value
            tagvalues(4, i) = DataGridView2.Rows(i).Cells(4).Value
            tagvalues(5, i) = DataGridView2.Rows(i).Cells(5).Value
            tagvalues(6, i) = DataGridView2.Rows(i).Cells(6).Value
            tagvalues(7, i) = DataGridView2.Rows(i).Cells(13).Value
        Next
        Return tagvalues
    End Function

    Public Function TagListErr_()
        On Error Resume Next

        ' While Connect is enabled, it reports True without checking. Otherwise it returns False
        ' at the first row whose cell 3, 4 or 5 has error text, and True if none does.
        If Connect.Enabled = True Then Return True
        If TreeView1.SelectedNode.Level = 1 Then
            GroupGotur(TreeView1.SelectedNode.Text)
        End If
        For i As Integer = 0 To DataGridView2.RowCount - 1
            If DataGridView2.Rows(i).Cells(3).ErrorText <> "" Then Return False
            If DataGridView2.Rows(i).Cells(4).ErrorText <> "" Then Return False
            If DataGridView2.Rows(i).Cells(5).ErrorText <> "" Then Return False

        Next
        Return True
    End Function


    ''' <summary>
    ''' Keeps the array as passed in NotAvaTagName.
    ''' </summary>
    Public Sub NotAvailableTagName(ByVal TagName As Array)
        NotAvaTagName = TagName
    End Sub
    ''' <summary>
    ''' Reading uses the first row whose cell 1 equals the name. It takes cell 2 from character 7
    ''' on, so "Cycle 250" gives Mid(s, 7, 9 - 6) = "250", and it returns 0 when no row matches.
    ''' </summary>
    Public Property GroupCycle_(ByVal GroupName As String) As UInt16
        Get
            For i As Integer = 0 To DataGridView2.RowCount - 1
                If GroupName = DataGridView2.Rows(i).Cells(1).Value Then Return CUShort(Mid(DataGridView2.Rows(i).Cells(2).Value, 7, DataGridView2.Rows(i).Cells(2).Value.ToString.Length - 6))

            Next
            Return 0
        End Get
        Set(ByVal value As UInt16)
            ' Values are clamped to 1..10000, so 0 becomes 1 and 20000 becomes 10000.
            If value < 1 Then value = 1
            If value > 10000 Then value = 10000
            For i As Integer = 0 To DataGridView2.RowCount - 1
                If GroupName = DataGridView2.Rows(i).Cells(1).Value Then DataGridView2.Rows(i).Cells(2).Value =
                    "Cycle " & value
            Next
            If TreeView1.Nodes.Count > 0 Then
                ' Child nodes are matched on the text before the apostrophe and rewritten as
                ' "Name'Cycle N", which keeps the tree and grid in step.
                For i As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1

                    Dim strs() As String = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")
                    If GroupName = strs(0) Then TreeView1.Nodes(0).Nodes(i).Text = GroupName & "'Cycle " & value
                Next
            End If

        End Set
    End Property
    ''' <summary>
    ''' GroupEnable stores the inverse of what this property exposes: a stored False reads as True.
    ''' The name is located with Array.IndexOf, which finds its first match in GroupName. An unknown
    ''' name reads as False, and writes to it are ignored.
    ''' </summary>
    Public Property GroupEnable_(ByVal Name As String) As Boolean
        Get
            Dim counter As Integer
            counter = Array.IndexOf(GroupName, Name)
            If counter > -1 Then
                If GroupEnable(counter) = True Then
                    Return False
                Else
                    Return True

                End If
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            Dim counter As Integer
            counter = Array.IndexOf(GroupName, Name)
            If counter > -1 Then
                If value = True Then
                    GroupEnable(counter) = False
                Else
                    GroupEnable(counter) = True
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds one entry per run of consecutive rows that share the key "cell 0 before the apostrophe,
    ''' cell 1, second word of cell 2". Rows A,G1,Cycle 100 / A,G1,Cycle 100 / A,G2,Cycle 50 give
    ''' "A,G1,100" and "A,G2,50". Equal keys that are not adjacent are listed again.
    ''' </summary>
    Public Function CreateGroupList()
        On Error Resume Next
        Dim snString(-1) As String
        Dim grupismi As String = ""
        For i As Integer = 0 To DataGridView2.RowCount - 1
            Dim arry() As String = Split(DataGridView2.Rows(i).Cells(2).Value, " ")
            Dim adar() As String = Split(DataGridView2.Rows(i).Cells(0).Value, "'")
            Dim listed As String = adar(0) & "," & DataGridView2.Rows(i).Cells(1).Value & "," & arry(1)
            If grupismi <> listed Then
                ' The array grows by one element per new key.
                ReDim Preserve snString(snString.Length)
                snString(snString.Length - 1) = listed
                grupismi = listed
            End If
        Next
        Return snString
    End Function
    ''' <summary>
    ''' The grouping key here is the whole cell 0 plus cell 1, not the split key used above, so the
    ''' two lists can differ in length. Each entry is the second word of cell 2 converted to UInt16.
    ''' </summary>
    Public Function CreateGroupListValue()
        On Error Resume Next
        Dim snString(-1) As UInt16
        Dim grupismi As String = ""
        For i As Integer = 0 To DataGridView2.RowCount - 1
            Dim listed As String = DataGridView2.Rows(i).Cells(0).Value & "," & DataGridView2.Rows(i).Cells(1).Value
            If grupismi <> listed Then
                Dim arry() As String = Split(DataGridView2.Rows(i).Cells(2).Value, " ")
                ReDim Preserve snString(snString.Length)
                snString(snString.Length - 1) = arry(1)
                grupismi = listed
            End If
        Next
        Return snString
    End Function
    Public Property FileMenu_ As Boolean
        Get
            ' Only NewButton is read back, though the setter toggles all five items.
            Return NewButton.Visible
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                NewButton.Visible = True
                OpenButton.Visible = True
                SaveButton.Visible = True
                SaveAs.Visible = True
                ToolStripSeparator3.Visible = True
            Else
                NewButton.Visible = False
                OpenButton.Visible = False
                SaveButton.Visible = False
                SaveAs.Visible = False
                ToolStripSeparator3.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both buttons are shown or hidden together; the getter reads Connect only.
    ''' </summary>
    Public Property ConnectButton_ As Boolean
        Get
            Return Connect.Visible
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                Connect.Visible = True
                DisConnect.Visible = True
            Else
                Connect.Visible = False
                DisConnect.Visible = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' The split container sits below the 25-pixel tool strip when it is shown and loses 22 more
    ''' pixels when the status strip is visible. For example, a 300-pixel control with both strips
    ''' shown gives a height of 253 at y = 25.
    ''' </summary>
    Public Property ToolStrip_ As Boolean
        Get
            Return ToolStrip1.Visible
        End Get
        Set(ByVal value As Boolean)
            ToolStrip1.Visible = value
            If value = False Then
                SplitContainer1.Location = New Point()
                If StatusStrip1.Visible = True Then SplitContainer1.Height = Me.Height - 22 Else SplitContainer1.Height =
                    Me.Height
            Else
                If StatusStrip1.Visible = True Then SplitContainer1.Height = Me.Height - 25 - 22 Else SplitContainer1.Height =
                    Me.Height - 25
                SplitContainer1.Location = New Point(0, 25)
            End If
        End Set
    End Property
    Public Property StatusStrip_ As Boolean
        Get
            Return StatusStrip1.Visible
        End Get
        Set(ByVal value As Boolean)
            ' The status strip sits at the bottom, so only the height changes here, not the
            ' location.
            StatusStrip1.Visible = value
            If value = False Then
                If ToolStrip1.Visible = True Then SplitContainer1.Height = Me.Height - 25 Else SplitContainer1.Height =
                    Me.Height
            Else
                If ToolStrip1.Visible = True Then SplitContainer1.Height = Me.Height - 22 - 25 Else SplitContainer1.Height =
                    Me.Height - 22
            End If
        End Set
    End Property
    ''' <summary>
    ''' These two properties only set flags. Whether the menus appear is decided wherever
    ''' GroupMenuEnb and DataGridMenuEnb are read.
    ''' </summary>
    Public Property TreeviewMenu_ As Boolean
        Get
            Return GroupMenuEnb
        End Get
        Set(ByVal value As Boolean)
            GroupMenuEnb = value
        End Set
    End Property
    Public Property DataGridMenu_ As Boolean
        Get
            Return DataGridMenuEnb
        End Get
        Set(ByVal value As Boolean)
            DataGridMenuEnb = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a one-element array. When the root node's back color is Salmon, the element holds
    ''' the first comma field of the root text, the PLC name. Otherwise, or if the tree is empty,
    ''' the element stays Nothing.
    ''' </summary>
    Public Function PlcErrorList_()
        On Error Resume Next
        Dim plcmes(0) As String
        If TreeView1.Nodes(0).BackColor = Color.Salmon Then
            Dim sepplc() As String = Split(TreeView1.Nodes(0).Text, ",")
            plcmes(0) = sepplc(0)
        End If
        Return plcmes
    End Function
End Class
