' One short example that does a COM host's part and no more. "register" or "unregister" does
' regasm's part (RegistrationServices isn't implemented under Mono) and prints the keys that then
' stand; a project file name shows a profinetcom in a form, loads that file, connects and writes
' the events it gets to the console.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Profinet_COM

Public Module Program

    Public Sub Main(ByVal Args() As String)
        If Args.Length = 0 Then
            Console.WriteLine("usage: ProfinetCOMExample register | unregister | <project file>")
        ElseIf Args(0) = "register" Or Args(0) = "unregister" Then
            Register(Args(0) = "register")
        Else
            Dim Host As New Form With {.Text = "profinetcom", .Width = 640, .Height = 400}
            Dim Com As New profinetcom With {.Dock = DockStyle.Fill}
            Host.Controls.Add(Com)
            AddHandler Com.ReadValuecom, Sub(sender As Object, TagId As Integer, Value As String) Console.WriteLine("ReadValuecom " & TagId & " " & Value)
            AddHandler Com.ReadErrcom, Sub(sender As Object, TagId As Integer) Console.WriteLine("ReadErrcom " & TagId)
            AddHandler Com.Connectedcom, Sub(sender As Object, Status As Boolean) Console.WriteLine("Connectedcom " & Status)
            AddHandler Com.TimeOutcom, Sub(sender As Object) Console.WriteLine("TimeOutcom")
            AddHandler Com.GenericErrcom, Sub(sender As Object, Message As String) Console.WriteLine("GenericErrcom " & Message)
            AddHandler Host.Shown, Sub()
                                       Com.LoadSettings_ = Args(0)
                                       Com.Connect_ = True
                                   End Sub
            Application.Run(Host)
        End If
    End Sub

    ''' <summary>
    ''' Calls profinetcom's ComRegisterFunction (or ComUnregisterFunction) method, as regasm does.
    ''' </summary>
    Public Sub Register(ByVal Kayit As Boolean)
        Dim Attribute As Type = If(Kayit, GetType(ComRegisterFunctionAttribute), GetType(ComUnregisterFunctionAttribute))
        For Each Method As MethodInfo In GetType(profinetcom).GetMethods(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
            If Method.IsDefined(Attribute, False) Then Method.Invoke(Nothing, New Object() {GetType(profinetcom)})
        Next
        Dim Name As String = "CLSID\{" & GetType(profinetcom).GUID.ToString.ToUpper & "}"
        Using Key As RegistryKey = Registry.ClassesRoot.OpenSubKey(Name)
            Console.WriteLine("HKEY_CLASSES_ROOT\" & Name & If(Key Is Nothing, " (none)", ""))
            If Key Is Nothing Then Exit Sub
            For Each SubName As String In Key.GetSubKeyNames
                Console.WriteLine("  " & SubName & " = " & Key.OpenSubKey(SubName).GetValue(""))
            Next
        End Using
    End Sub
End Module
