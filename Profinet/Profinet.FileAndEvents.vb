' Saves the control's project to a text file of ¶-separated lines and loads it back. It also
' forwards mouse and key input from the inner controls as the control's own events, and takes tag
' writes through the default Value_ property. A file holds one D line of six 0/1 view flags, then
' A, B and C lines for the first three levels of TreeView1, then one Tag line per DataGridView2
' row. Kaydet writes that order and KayitGetir reads it back line by line, with GetStreamReader
' choosing the text encoding. After a load the first top node is selected and DataGridView1 is
' refreshed through NetPropertDoldur, NetworkGetir and HataKontrol. Value_ checks a write against
' the tag's type, stores it in DataGridView2 and queues the tag with YazYerBul.
Imports Microsoft.Win32
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class Profinet
    Inherits System.Windows.Forms.UserControl

#Region "File Fonk"

    ''' <summary>
    ''' Saving needs at least one top node. With no file name yet, the click is handed to SaveAs, so
    ''' from here Kaydet is only reached once FileName_ is set.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        If TreeView1.Nodes.Count = 0 Then
            RaiseEvent GenericErr_(Me, "Project is empty!")
            Exit Sub
        End If

        If FileName_ = "" Then
            SaveAs.PerformClick()
            Exit Sub
        End If

        Kaydet()

    End Sub

    Private Sub NewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewButton.Click
        NewButtonYrd()
    End Sub

    ''' <summary>
    ''' Resets to an empty project. Clearing FileName_ sends the next Save through SaveAs instead of
    ''' overwriting the last opened file.
    ''' </summary>
    Private Sub NewButtonYrd()
        DataGridView1.Rows.Clear()
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView2.Rows.Clear()
        TreeView1.Nodes.Clear()
        FileName_ = ""
    End Sub

    Private Sub OpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        ' Cancelling the dialog leaves the current project untouched.
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' Everything is cleared before loading because KayitGetir appends, and it finds a B line's
        ' parent as top node aCount - 1, which only matches when the tree starts empty.
        DataGridView1.Rows.Clear()
        DataGridView2.Rows.Clear()
        TreeView1.Nodes.Clear()

        FileName_ = OpenFileDialog1.FileName

        KayitGetir()
    End Sub

    ''' <summary>
    ''' Overwrites FileName_ (append False) with the whole project. Any failure, including opening
    ''' the file, is reported through GenericErr_ with the exception message instead of being
    ''' thrown.
    ''' </summary>
    Private Sub Kaydet()
        Try

            ' When SelectNode is 1, GroupGotur runs with the selected node's text before anything
            ' is written, so whatever it does is done before the tree and grids are read below.
            If SelectNode = 1 Then
                GroupGotur(TreeView1.SelectedNode.Text)
            End If

            Dim myFile = My.Computer.FileSystem.OpenTextFileWriter(FileName_, False)
            Dim S As String

            ' Each flag is 0 for hidden or off and 1 otherwise, each followed by ¶; with all six
            ' set the header is "D¶1¶1¶1¶1¶1¶1¶", whose trailing ¶ gives Split eight fields on
            ' load. KayitGetir reads field 1 as the file buttons, 2 the connection buttons, 3
            ' ToolStrip1, 4 StatusStrip1, 5 GroupMenuEnb and 6 DataGridMenuEnb.
            If NewButton.Visible = False Then
                S = "D¶" & "0" & "¶" 'Dosya Görunumu 
            Else
                S = "D¶" & "1" & "¶" 'Dosya Görunumu 
            End If

            If Connect.Visible = False Then
                S += "0" & "¶" 'Baglantı Görunumu
            Else
                S += "1" & "¶" 'Baglantı Görunumu 
            End If

            If ToolStrip1.Visible = False Then
                S += "0" & "¶" 'Alet cubuk
            Else
                S += "1" & "¶" 'Alet cubuk 
            End If

            If StatusStrip1.Visible = False Then
                S += "0" & "¶" 'Durum Cubuk
            Else
                S += "1" & "¶" 'Durum Cubuk 
            End If

            If GroupMenuEnb = False Then
                S += "0" & "¶" 'Group menu
            Else
                S += "1" & "¶" 'Group menu 
            End If

            If DataGridMenuEnb = False Then
                S += "0" & "¶" 'DataGridMenu
            Else
                S += "1" & "¶" 'DataGridMenu 
            End If

            myFile.WriteLine(S)

            ' Only three levels are written: top nodes as A, children as B and grandchildren as C,
            ' each right after its parent, which is the order the loader needs to attach them.
            ' Deeper nodes are not stored.
            For I = 0 To TreeView1.Nodes.Count - 1
                S = "A¶" & TreeView1.Nodes.Item(I).Text
                myFile.WriteLine(S)
                For t = 0 To TreeView1.Nodes.Item(I).Nodes.Count - 1
                    S = "B¶" & TreeView1.Nodes.Item(I).Nodes.Item(t).Text
                    myFile.WriteLine(S)
                    For t2 = 0 To TreeView1.Nodes.Item(I).Nodes.Item(t).Nodes.Count - 1
                        S = "C¶" & TreeView1.Nodes.Item(I).Nodes.Item(t).Nodes.Item(t2).Text
                        myFile.WriteLine(S)
                    Next
                Next
            Next

            ' A Tag line holds DataGridView2 columns 0 to 7 and then column 13, nine fields after
            ' "Tag"; columns 8 to 12 are not stored. An empty cell leaves an empty field between
            ' two ¶.
            For t = 0 To DataGridView2.RowCount - 1
                S = "Tag¶" & DataGridView2.Rows(t).Cells(0).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(1).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(2).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(3).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(4).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(5).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(6).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(7).Value & "¶" & _
                                    DataGridView2.Rows(t).Cells(13).Value

                myFile.WriteLine(S)
            Next

            myFile.Close()


        Catch ex As Exception
            RaiseEvent GenericErr_(Me, "File Save Error:" & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an open reader, typed as Object since no type is given, which the caller must close.
    ''' The first line is read with the reader's default encoding; if Split on ¶ gives more than one
    ''' field, the ¶ was read correctly and the file is reopened the same way. Otherwise, or on any
    ''' error, it is reopened with Encoding.Default, the system's ANSI code page.
    ''' </summary>
    Public Function GetStreamReader()

        On Error GoTo eski
        Dim reader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName_)
        Dim line As String = reader.ReadLine
        Dim line2() As String = Split(line, "¶") 'dosya görunumu
        reader.Close()

        ' An empty file also lands in the fallback, since Split of the Nothing returned by
        ' ReadLine gives a single empty field.
        If line2.Length > 1 Then
            Return My.Computer.FileSystem.OpenTextFileReader(FileName_)
        End If
eski:
        Return My.Computer.FileSystem.OpenTextFileReader(FileName_, System.Text.Encoding.Default)

    End Function

    ''' <summary>
    ''' Takes the decimal separator (Ayrac) and the time separator (AyracTime) from the current
    ''' culture, for the value checks and the time texts.
    ''' </summary>
    Private Sub Acılıs()
        Ayrac = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        AyracTime = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
    End Sub

    ''' <summary>
    ''' Fills the tree and DataGridView2 from FileName_, dispatching each line on its first ¶ field;
    ''' lines with any other first field are skipped. A missing file loads nothing without an error.
    ''' A read failure is reported through GenericErr_ and keeps what was loaded so far. The
    ''' selection and grid setup after the Try run after either outcome.
    ''' </summary>
    Private Sub KayitGetir()
        Try


            ' Separators are taken from the current culture on every load, before HataKontrol
            ' checks the loaded values below.
            Acılıs()

            If My.Computer.FileSystem.FileExists(FileName_) Then
                Using reader As System.IO.StreamReader = GetStreamReader()
                Dim aCount = 0
                Dim t = 0

                While reader.Peek >= 0
                    Dim line As String = reader.ReadLine
                    Dim line2() As String = Split(line, "¶")

                    ' The flag fields are compared with the number 0, so "0" hides and any other
                    ' number shows. Non-numeric text, or a D line with fewer than seven fields,
                    ' throws and ends the load as a File Load Error.
                    If line2(0) = "D" Then
                        'Dosya Görunumu
                        If line2(1) = 0 Then
                            NewButton.Visible = False
                            OpenButton.Visible = False
                            SaveButton.Visible = False
                            SaveAs.Visible = False
                            ToolStripSeparator3.Visible = False
                        Else
                            NewButton.Visible = True
                            OpenButton.Visible = True
                            SaveButton.Visible = True
                            SaveAs.Visible = True
                            ToolStripSeparator3.Visible = True
                        End If

                        If line2(2) = 0 Then  'Baglantı Görunumu
                            Connect.Visible = False
                            DisConnect.Visible = False
                        Else
                            Connect.Visible = True
                            DisConnect.Visible = True
                        End If

                        If line2(3) = 0 Then  'Alet Cubugu
                            ToolStrip1.Visible = False
                        Else
                            ToolStrip1.Visible = True
                        End If

                        If line2(4) = 0 Then  'Durum Cubugu
                            StatusStrip1.Visible = False
                        Else
                            StatusStrip1.Visible = True
                        End If

                        ' Places SplitContainer1 between the bars: 25 pixels are kept for
                        ' ToolStrip1 at the top and 22 for StatusStrip1 at the bottom. Example: a
                        ' 400-pixel-high control with both bars shown gets a 353-pixel
                        ' SplitContainer1 at Y 25. With neither bar it is 400 high at Y 0, since
                        ' locat starts at 0,0.
                        Dim locat As Point

                        If ToolStrip1.Visible = False Then
                            SplitContainer1.Location = locat
                            If StatusStrip1.Visible = True Then
                                SplitContainer1.Height = Me.Height - 22
                            Else
                                SplitContainer1.Height = Me.Height
                            End If
                        Else
                            If StatusStrip1.Visible = True Then
                                SplitContainer1.Height = Me.Height - 25 - 22
                            Else
                                SplitContainer1.Height = Me.Height - 25
                            End If
                            locat.Y = 25
                            SplitContainer1.Location = locat
                        End If

                        'Group Menu
                        If line2(5) = 0 Then
                            GroupMenuEnb = False
                        Else
                            GroupMenuEnb = True
                        End If

                        If line2(6) = 0 Then
                            DataGridMenuEnb = False
                        Else
                            DataGridMenuEnb = True
                        End If

                    End If

                    ' Each A line adds a top node and restarts the B counter t, so following B
                    ' lines attach to top node aCount - 1. A B or C line before any A line asks
                    ' for index -1, and the exception ends the load.
                    If line2(0) = "A" Then
                        TreeView1.Nodes.Add(line2(1))
                        aCount = aCount + 1
                        t = 0
                    End If


                    If line2(0) = "B" Then
                        TreeView1.Nodes(aCount - 1).Nodes.Add(line2(1))
                        t = t + 1
                    End If

                    If line2(0) = "C" Then
                        ' C lines attach to a node found by the B counter t, which each A line
                        ' starts again, so a C line must follow the B line it belongs to.
                        TreeView1.Nodes(aCount - 1).Nodes(t - 1).Nodes.Add(line2(1))
                    End If

                    ' Each accepted Tag line appends one row and fills columns 0 to 7 from fields
                    ' 1 to 8, the order Kaydet writes them in.
                    If line2(0) = "Tag" Then
                        If line2.Length > 6 Then
                            DataGridView2.Rows.Add()
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = line2(1)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(1).Value = line2(2)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(2).Value = line2(3)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(3).Value = line2(4)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(4).Value = line2(5)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(5).Value = line2(6)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(6).Value = line2(7)
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(7).Value = line2(8)

                            ' Field 9 is column 13. Without it, column 13 is set from the type
                            ' text in field 6 (column 5). Boolean and the 8-bit types give 1; the
                            ' 16-bit types, Counter, Simatic Time and Date give 2; the 32-bit
                            ' types, Floatpoint, Time and Time Of Day give 4. Matching is exact,
                            ' so any other text leaves column 13 empty.
                            If line2.Length > 9 Then
                                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = line2(9)
                            Else


                                Select Case (line2(6))
                                    Case Is = "Boolean"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 1
                                    Case Is = "Usigned int8"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 1
                                    Case Is = "Signed int8"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 1
                                    Case Is = "Usigned int16"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 2
                                    Case Is = "Signed int16"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 2
                                    Case Is = "Usigned int32"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 4
                                    Case Is = "Signed int32"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 4
                                    Case Is = "Floatpoint"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 4
                                    Case Is = "Counter"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 2
                                    Case Is = "Simatic Time"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 2
                                    Case Is = "Time"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 4
                                    Case Is = "Time Of Day"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 4
                                    Case Is = "Date"
                                        DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(13).Value = 2
                                End Select

                            End If

                        End If
                    End If

                End While
                End Using
            End If

        Catch ex As Exception
            RaiseEvent GenericErr_(Me, "File Load Error:" & ex.Message)
        End Try

        ' Errors from closing file number 1 are ignored so the steps below still run.
        Try
            FileClose(1)
        Catch ex As Exception
        End Try

        ' SelectNode is reset, and when the tree has nodes the first top node is selected.
        ' DataGridView1 is then set up from it with columns 0, 1, 2 and 5 read only and no user
        ' row adding or deleting.
        SelectNode = 0
        If TreeView1.Nodes.Count > 0 Then
            TreeView1.SelectedNode = TreeView1.Nodes(0)
            NetPropertDoldur()
            NodeOld_ = TreeView1.SelectedNode.Text
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.Columns(5).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False

            NetworkGetir()

            HataKontrol()

            ' Errors set by HataKontrol on DataGridView1 are copied to the DataGridView2 row with
            ' the same index, columns 0, 1, 2 and 4 going to 3, 4, 5 and 7. DataGridView2 must
            ' therefore have at least as many rows as DataGridView1.
            For t = 0 To DataGridView1.RowCount - 1
                DataGridView2.Rows(t).Cells(3).ErrorText = DataGridView1.Rows(t).Cells(0).ErrorText
                DataGridView2.Rows(t).Cells(4).ErrorText = DataGridView1.Rows(t).Cells(1).ErrorText
                DataGridView2.Rows(t).Cells(5).ErrorText = DataGridView1.Rows(t).Cells(2).ErrorText
                DataGridView2.Rows(t).Cells(7).ErrorText = DataGridView1.Rows(t).Cells(4).ErrorText
            Next

            TreeView1.ExpandAll()
        End If

    End Sub

#End Region


#Region " Control Events"

    ''' <summary>
    ''' Input from DataGridView1, TreeView1 and ToolStrip1 is passed on with the control itself as
    ''' sender, so a host sees one source whichever inner control was used.
    ''' </summary>
    Public Event MouseDown As MouseDownEventHandler
    Public Event MouseMove As MouseMoveEventHandler
    Public Event MouseUp As MouseUpEventHandler

    Public Event KeyDown As KeyDownEventHandler

#End Region

    ''' <summary>
    ''' Of these, only GenericErr_, ReadValue_ and SetErr_ are raised in this file; GenericErr_
    ''' carries the load and save messages.
    ''' </summary>
    Public Event Connected_ As Connected_EventHandler
    Public Event ReadValue_ As ReadValue_EventHandler
    Public Event ReadErr_ As ReadErr_EventHandler
    Public Event SetErr_ As SetErr_EventHandler
    Public Event TimeOut_ As TimeOut_EventHandler
    Public Event GenericErr_ As GenericErr_EventHandler

#Region " Mouse Events"
    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub DataGridView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub
    Private Sub DataGridView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub


    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub
    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub TreeView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub
    Private Sub ToolStrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub ToolStrip1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub ToolStrip1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub ToolStrip1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStrip1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub

#End Region
    ''' <summary>
    ''' Default property indexed by DataGridView2 row number. Reading gives column 6 of that row, or
    ''' an empty string when TagId is past the last row. Writing checks, stores and queues the
    ''' value, and every refused write ends in SetErr_ for that TagId.
    ''' </summary>
    Default Public Property Value_(ByVal TagId As Integer) As String
        Get
            If TagId < DataGridView2.RowCount Then
                Return DataGridView2.Rows(TagId).Cells(6).Value
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If TagId > DataGridView2.RowCount - 1 Then
                GoTo SetHata
            End If

            ' A write refused because Connect_ is False, or because integer_kontrol rejects it
            ' against the type text in column 5, first raises ReadValue_ with the unchanged column
            ' 6 value and then SetErr_.
            If Connect_ = False Then
                RaiseEvent ReadValue_(Me, TagId, DataGridView2.Rows(TagId).Cells(6).Value)
                GoTo SetHata
            End If

            If integer_kontrol(DataGridView2.Rows(TagId).Cells(5).Value, value) = False Then
                RaiseEvent ReadValue_(Me, TagId, DataGridView2.Rows(TagId).Cells(6).Value)
                GoTo SetHata
            End If

            ' Ret_Sayi is stored in column 7 only after the check passes. Kaydet saves this
            ' column, and it is copied into DataGridView1 column 4 below.
            DataGridView2.Rows(TagId).Cells(7).Value = Ret_Sayi

            ' Unless SenkronBlok is set, a tag that Senkron maps to a DataGridView1 row (an index
            ' above -1) gets the same value in that row's column 4, and ReadValueBlok is set for
            ' the tag.
            If SenkronBlok = False Then
                If Senkron(TagId) > -1 Then
                    DataGridView1.Rows(Senkron(TagId)).Cells(4).Value = DataGridView2.Rows(TagId).Cells(7).Value
                    ReadValueBlok(TagId) = True
                End If
            End If

            YazYerBul(TagId)

            ' After queuing, a PokeTcp interval of 5000 or more is cut to 1000; shorter intervals
            ' stay as they are.
            If PokeTcp.Interval >= 5000 Then PokeTcp.Interval = 1000
            Exit Property

SetHata:
            RaiseEvent SetErr_(Me, TagId)

        End Set
    End Property

    ''' <summary>
    ''' Queues a write of TagId, for Value_ and the grid's Write Value column alike. A tag already
    ''' in the queue is not added again. If its only slot is the one at YazSıra, whose write may be
    ''' under way, it gets a second slot unless a later slot already holds it. Then looks for the
    ''' first free slot from YazSıra on, then from the start. If every slot is taken, the tag is not
    ''' queued and no error is raised.
    ''' </summary>
    Sub YazYerBul(ByVal TagId As Integer)
        Dim I As Integer

        I = Array.IndexOf(YazRowNo, TagId)
        ' Example: if YazRowNo holds 5 only at index 0 and YazSıra is 0, the search from index 1
        ' returns -1 and tag 5 gets a second slot. If 5 were also at index 3, that search finds it
        ' and nothing is added.
        If I = YazSıra AndAlso (I + 1) < YazRowNo.Length Then I = Array.IndexOf(YazRowNo, TagId, I + 1)
        If I > -1 Then Exit Sub

        I = Array.IndexOf(YazVar, False, YazSıra)
        If I > -1 Then
            YazRowNo(I) = TagId
            YazVar(I) = True
        Else
            I = Array.IndexOf(YazVar, False)
            If I > -1 Then
                YazRowNo(I) = TagId
                YazVar(I) = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reading returns an empty string. Setting does nothing for an empty owner. Otherwise it
    ''' builds a key from LicenceOwner with "Profinet" appended, one 3-character group per character
    ''' joined by "-", and sets TimeOutCnt to -1 when the key equals value.
    ''' </summary>
    Public Property Licence_(ByVal LicenceOwner As String) As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            If LicenceOwner = "" Then Exit Property
            LicenceOwner += "Profinet"

            Dim Lic As Integer
            Dim LicS As String
            Dim Licen As String = ""

            ' Example for "A" (code 65) at position 1: shifted left 3 is 520, halved 260, squared
            ' and times 1 is 67600, minus 1111 is 66489, cut to "664". Results shorter than three
            ' characters get zeros appended.
            For t = 1 To LicenceOwner.Length
                Lic = Asc(Mid(LicenceOwner, t, 1))
                Lic = Lic << 3
                Lic = Lic / 2
                Lic = Lic * Lic * t
                Lic = Lic - 1111

                LicS = CStr(Lic)

                If LicS.Length > 3 Then LicS = Mid(LicS, 1, 3)
                If LicS.Length < 3 Then LicS += "0"
                If LicS.Length < 2 Then LicS += "00"
                If LicS.Length < 1 Then LicS += "000"
                Licen += LicS & "-"

            Next
            ' Drops the trailing "-" left by the last group.
            Licen = Mid(Licen, 1, Licen.Length - 1)

            If Licen = value Then TimeOutCnt = -1

        End Set
    End Property

    ''' <summary>
    ''' Only the setter has an effect: it stores value in DerlemeZaman.
    ''' </summary>
    Public Property DerlemeZaman_(ByVal Zaman As Date) As Date
        Get
            Return ""
        End Get
        Set(ByVal value As Date)
            DerlemeZaman = value
        End Set
    End Property
End Class
