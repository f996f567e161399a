' A stand-in for Microsoft.InteropFormTools, which no registry serves: only the members that
' profinetcom (Profinet_COM) calls, written from those calls.
Imports Microsoft.Win32

''' <summary>
''' Writes and removes the registry keys by which a COM host finds an ActiveX control.
''' </summary>
Public NotInheritable Class ComRegistration

    Private Shared Function ClsidKey(ByVal t As Type) As String
        Return "CLSID\{" & t.GUID.ToString.ToUpper & "}"
    End Function

    Public Shared Sub RegisterControl(ByVal t As Type)
        Using Key As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClsidKey(t))
            Key.CreateSubKey("Control").Close()
            ' OLEMISC_RECOMPOSEONRESIZE, CANTLINKINSIDE, INSIDEOUT, ACTIVATEWHENVISIBLE, SETCLIENTSITEFIRST
            Key.CreateSubKey("MiscStatus").SetValue("", "131457")
            ' The type library's id, derived from the assembly's name (GetTypeLibGuidForAssembly is
            ' not implemented under Mono).
            Dim Hash() As Byte = Security.Cryptography.MD5.Create.ComputeHash(Text.Encoding.UTF8.GetBytes(t.Assembly.FullName))
            Key.CreateSubKey("TypeLib").SetValue("", New Guid(Hash).ToString("B").ToUpper)
            Dim Version As Version = t.Assembly.GetName.Version
            Key.CreateSubKey("Version").SetValue("", Version.Major & "." & Version.Minor)
        End Using
    End Sub

    Public Shared Sub UnregisterControl(ByVal t As Type)
        Using Key As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClsidKey(t), True)
            If Key Is Nothing Then Exit Sub
            For Each Name As String In {"Control", "MiscStatus", "TypeLib", "Version"}
                Key.DeleteSubKeyTree(Name, False)
            Next
        End Using
    End Sub
End Class

''' <summary>
''' Colour conversion and focus validation for a control hosted natively by a COM container.
''' </summary>
Public NotInheritable Class ActiveXControlHelpers

    Public Shared Function GetOleColorFromColor(ByVal Value As Color) As Integer
        Return ColorTranslator.ToOle(Value)
    End Function

    Public Shared Function GetColorFromOleColor(ByVal OleColor As Integer) As Color
        Return ColorTranslator.FromOle(OleColor)
    End Function

    ''' <summary>
    ''' Hooks the handler to the LostFocus of the control and of each child, now and later.
    ''' </summary>
    Public Shared Sub WireUpHandlers(ByVal Ctl As Control, ByVal Handler As EventHandler)
        AddHandler Ctl.LostFocus, Handler
        AddHandler Ctl.ControlAdded, Sub(sender As Object, e As ControlEventArgs) WireUpHandlers(e.Control, Handler)
        For Each Child As Control In Ctl.Controls
            WireUpHandlers(Child, Handler)
        Next
    End Sub

    ''' <summary>
    ''' Validates the control's children, so that their error providers show.
    ''' </summary>
    Public Shared Sub HandleFocus(ByVal Ctl As ContainerControl)
        Ctl.ValidateChildren()
    End Sub
End Class
