Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports Microsoft.InteropFormTools

<ComClass(profinetcom.ClassId, profinetcom.InterfaceId, profinetcom.EventsId)> _
Partial Public Class profinetcom

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "73f25028-77ee-4b40-aab0-e2d82da6857a"
    Public Const InterfaceId As String = "fbdd194a-f5a5-41bc-8963-8b6eacb32254"
    Public Const EventsId As String = "7b20d89e-bf22-4234-92df-482c8637c1f9"
#End Region

#Region "COM Registration"
    ' This function is called when the assembly is registered 
    ' for COM-callable operation. In order to be properly 
    ' registered, a strong name key must be assigned to the 
    ' assembly containing this class. This is done on the 
    ' "Project Property Pages", using the "Build" page.
    '
    ' WARNING: Do not remove or modify this function!
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    ' This function is called when the assembly is unregistered. 
    ' WARNING: Do not remove or modify this function!
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    ' These are events that will be exposed to the COM client
    ' as events from this class's default source interface.
    Public Delegate Sub ClickEventHandler()
    Public Delegate Sub DblClickEventHandler()

    ' Define the events that are exposed to COM, rerouting any
    ' calls from the underlying .NET control.
    Public Shadows Event Click As ClickEventHandler
        ''' <summary>
        ''' Click is re-raised with no arguments because the COM event delegates declared above take
        ''' no parameters.
        ''' </summary>
        Private Sub InteropUserControl_Click(ByVal sender As Object, _
                                        ByVal e As System.EventArgs) Handles MyBase.Click
            RaiseEvent Click()
        End Sub
    Public Shadows Event DblClick As DblClickEventHandler
        Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, _
                                                    ByVal e As System.EventArgs) Handles Me.DoubleClick
            RaiseEvent DblClick()
        End Sub

#Region "Properties wrapped from the base control for COM Support"

    ' These definitions are aliased properties and methods 
    '	from the underyling base control. These mapping allow
    '	existing .NET properties and methods to be used within
    '	the control without alteration.

    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    Public Property ForegroundColor() As Integer
        Get
            ' COM hosts exchange colours as OLE_COLOR integers. The helper converts between that
            ' form and System.Drawing.Color in both directions.
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ' Setting a background image is not supported on this control.
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' The getter always returns Nothing, whatever was assigned.
            Return Nothing
        End Get

        Set(ByVal Value As System.Drawing.Image)
            ' Warn the user and keep the base property cleared.
            If Value IsNot Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", vbInformation)
            End If

            ' The base image is cleared on every assignment, including after the warning, so no
            ' image is ever painted.
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
#End Region

#Region "Methods wrapped from the base control for COM Support"
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
#End Region

    ' Many windows forms controls use the LostFocus event to perform/show
    ' validation. When a Windows Forms UserControl Interop UserControl is 
    ' parented natively by the container ,the Windows Forms component 
    ' validation architecture doesn't perform as expected
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.LostFocus

        ' Display any ErrorProviders attached to this control or it's child 
        ' controls. This has no affect on OLE-style component validation.
        ' The .NET 2.0 managed container performs validation, but will not
        ' when the control is native hosted.
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.OnCreateControl()
    End Sub

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_DESTROY As Integer = &H2
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        ' When the native container performs translate accelerator
        ' functionality, the control doesn't see the WM_SETFOCUS messages,
        ' so OnEnter is raised here.

        If m.Msg = WM_SETFOCUS Then
            OnEnter(New EventArgs())
        Else
            ' WM_PARENTNOTIFY arrives when a child is clicked. Only left and right button presses
            ' count, so focus entry is raised before the child handles the click.
            If m.Msg = WM_PARENTNOTIFY _
                AndAlso (m.WParam.ToInt32 = WM_LBUTTONDOWN _
                        OrElse m.WParam.ToInt32 = WM_RBUTTONDOWN) Then
                ' A child control was clicked: raise OnEnter if this
                ' instance does not yet contain the focus.
                If Not ContainsFocus Then
                    OnEnter(New EventArgs())
                End If
            Else
                ' The window is destroyed by the native host, not through Windows Forms, so this
                ' message is where the control cleans up. The IsDisposed and Disposing checks
                ' prevent a second Dispose while disposal is already running.
                If m.Msg = WM_DESTROY AndAlso Not IsDisposed AndAlso Not Disposing Then
                    ' Make sure the control is cleaned up when the native host destroys its window.
                    Dispose()
                End If
            End If
        End If

        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Every child added at any time gets the validation handler, so validation also works for
    ''' children added after construction.
    ''' </summary>
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Wire up validation handling for the added child control
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    ' This event handler manages validation for native
    ' hosted usercontrols with child controls.
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus moving between child controls still inside this control is not a Leave, so nothing
        ' is raised until focus leaves the whole control.
        If ContainsFocus Then
            Return
        End If

        Me.OnLeave(e)

        If Me.CausesValidation Then
            Dim ce As New System.ComponentModel.CancelEventArgs()
            Me.OnValidating(ce)

            ' A cancelled validation pulls focus back to the active child. If there is no active
            ' child, the else branch runs and OnValidated is raised even though validation was
            ' cancelled.
            If ce.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    ' Define the events that are exposed to COM, rerouting any
    ' calls from the underlying .NET control.
    Public Shadows Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event Connectedcom(ByVal sender As Object, ByVal Status As Boolean)
    Public Event ReadValuecom(ByVal sender As Object, ByVal TagId As Integer, ByVal Value As String)
    Public Event ReadErrcom(ByVal sender As Object, ByVal TagId As Integer)
    Public Event SetErrcom(ByVal sender As Object, ByVal TagId As Integer)
    Public Event TimeOutcom(ByVal sender As Object)
    Public Event GenericErrcom(ByVal sender As Object, ByVal Message As String)

    Private Sub Profinet1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Profinet1.MouseDown
        ' Me is passed as sender instead of Profinet1, so the host sees this control as the source
        ' and never receives the inner control.
        RaiseEvent MouseDown(Me, e)
    End Sub
    Private Sub Profinet1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Profinet1.MouseUp
        RaiseEvent MouseUp(Me, e)

    End Sub
    Private Sub Profinet1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Profinet1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub
    Private Sub Profinet1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Profinet1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub
    ''' <summary>
    ''' The connection state from the inner control is forwarded unchanged to the COM event
    ''' Connectedcom.
    ''' </summary>
    Private Sub profinet1_Connected_(ByVal sender As System.Object, ByVal Status As System.Boolean) Handles Profinet1.Connected_
        RaiseEvent Connectedcom(Me, Status)
    End Sub
    Private Sub profinet1_Readvalue_(ByVal sender As System.Object, ByVal TagId As System.UInt32, ByVal Value As System.String) Handles Profinet1.ReadValue_
        ' The inner control reports tag ids as UInt32, and the COM event carries them as Integer.
        ' An id above 2147483647 cannot convert and throws inside this handler.
        RaiseEvent ReadValuecom(Me, CInt(TagId), Value)
    End Sub
    Private Sub profinet1_ReadErr_(ByVal sender As System.Object, ByVal TagId As System.UInt32) Handles Profinet1.ReadErr_
        ' Same UInt32 to Integer conversion and range limit as ReadValuecom.
        RaiseEvent ReadErrcom(Me, CInt(TagId))
    End Sub
    Private Sub profinet1_SetErr_(ByVal sender As System.Object, ByVal TagId As System.UInt32) Handles Profinet1.SetErr_
        RaiseEvent SetErrcom(Me, CInt(TagId))
    End Sub
    Private Sub profinet1_TimeOut_(ByVal sender As System.Object) Handles Profinet1.TimeOut_
        RaiseEvent TimeOutcom(Me)
    End Sub
    Private Sub profinet1_GenericErr_(ByVal sender As System.Object, ByVal Message As String) Handles Profinet1.GenericErr_
        RaiseEvent GenericErrcom(Me, Message)
    End Sub

    Public Property AutoStart_() As Boolean
        Get
            Return Profinet1.AutoStart_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.AutoStart_ = value
        End Set
    End Property

    Public Property FileName_() As String
        Get
            Return Profinet1.FileName_
        End Get
        Set(ByVal value As String)
            Profinet1.FileName_ = value
        End Set
    End Property

    Public Property Connection_() As Boolean
        Get
            Return Profinet1.Connection_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.Connection_ = value
        End Set
    End Property

    Public Property Value_(ByVal TagId As Integer) As String
        Get
            ' Only positive tag ids reach the inner control. For zero or a negative id the getter
            ' returns the text "0" without reading anything, so a host cannot tell that from a tag
            ' whose value really is 0.
            If TagId > 0 Then Return Profinet1.Value_(TagId)
            Return "0"
        End Get
        Set(ByVal value As String)
            ' The setter also forwards id 0, unlike the getter. Negative ids are dropped silently.
            If TagId >= 0 Then Profinet1.Value_(TagId) = value
        End Set
    End Property

    Public Property Licence_(ByVal LicenceOwner As String) As String
        Get
            ' The licence value is keyed by the owner string and passed through unchanged. Any
            ' validation happens in the inner control.
            Return Profinet1.Licence_(LicenceOwner)
        End Get
        Set(ByVal value As String)
            Profinet1.Licence_(LicenceOwner) = value
        End Set
    End Property

    Public Property LoadSettings_() As String
        Get
            Return Profinet1.LoadSettings_
        End Get
        Set(ByVal value As String)
            Profinet1.LoadSettings_ = value
        End Set
    End Property

    Public Sub SaveSettings_(ByVal value As String)
        Profinet1.SaveSettings_(value)
    End Sub

    Public Property Connect_() As Boolean
        Get
            Return Profinet1.Connect_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.Connect_ = value
        End Set
    End Property

    Public Property PlcName_() As String
        Get
            Return Profinet1.PlcName_
        End Get
        Set(ByVal value As String)
            Profinet1.PlcName_ = value
        End Set
    End Property

    Public Property PollInterval_() As Integer
        Get
            Return Profinet1.PollInterval_
        End Get
        Set(ByVal value As Integer)
            ' Negative intervals are ignored without error. Values above 65535 do not fit the
            ' UShort conversion and raise an exception back to the host: 65535 is accepted, 65536
            ' is not.
            If value >= 0 Then Profinet1.PollInterval_ = CUShort(value)
        End Set
    End Property

    Public Property PlcIpAddress__() As String
        Get
            Return Profinet1.PlcIpAddress__
        End Get
        Set(ByVal value As String)
            Profinet1.PlcIpAddress__ = value
        End Set
    End Property

    Public Property PlcPortAddress_() As Integer
        Get
            Return Profinet1.PlcPortAddress_
        End Get
        Set(ByVal value As Integer)
            ' Same rule as PollInterval_: a negative port is ignored, 0 to 65535 is forwarded, and
            ' anything larger fails the UShort conversion.
            If value >= 0 Then Profinet1.PlcPortAddress_ = CUShort(value)
        End Set
    End Property

    Public Function TagList_() As Object
        Return Profinet1.TagList_()
    End Function

    Public Function TagListErr_() As Object
        ' Whatever the inner call produces is not passed on. The method always returns True once
        ' the call completes without an exception.
        Profinet1.TagListErr_()
        Return True
    End Function

    Public Sub NotAvailableTagName(ByVal TagName As String)
        ' The incoming string is a list of tag names separated by character code 20. A single name
        ' with no separator becomes a one-element array, and an empty string becomes one empty
        ' element, not an empty array.
        Profinet1.NotAvailableTagName(TagName.Split(Chr(20)))
    End Sub


    Public Property GroupCycle_(ByVal GroupName As String) As Integer
        Get
            Return Profinet1.GroupCycle_(GroupName)
        End Get
        Set(ByVal value As Integer)
            ' The cycle for the named group follows the same UShort rule. A negative value leaves
            ' the existing cycle unchanged.
            If value >= 0 Then Profinet1.GroupCycle_(GroupName) = CUShort(value)
        End Set
    End Property

    Public Property FileMenu_() As Boolean
        Get
            Return Profinet1.FileMenu_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.FileMenu_ = value
        End Set
    End Property


    Public Property ConnectButton_() As Boolean
        Get
            Return Profinet1.ConnectButton_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.ConnectButton_ = value
        End Set
    End Property

    Public Property ToolStrip_() As Boolean
        Get
            Return Profinet1.ToolStrip_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.ToolStrip_ = value
        End Set
    End Property

    Public Property StatusStrip_() As Boolean
        Get
            Return Profinet1.StatusStrip_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.StatusStrip_ = value
        End Set
    End Property

    Public Property TreeviewMenu_() As Boolean
        Get
            Return Profinet1.TreeviewMenu_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.TreeviewMenu_ = value
        End Set
    End Property

    Public Property DataGridMenu_() As Boolean
        Get
            Return Profinet1.DataGridMenu_
        End Get
        Set(ByVal value As Boolean)
            Profinet1.DataGridMenu_ = value
        End Set
    End Property

End Class
