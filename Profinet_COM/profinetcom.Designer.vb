<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class profinetcom
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Profinet1 = New Profinet.Profinet()
        Me.SuspendLayout()
        '
        'Profinet1
        '
        Me.Profinet1.Connect_ = False
        Me.Profinet1.ConnectButton_ = True
        Me.Profinet1.DataGridMenu_ = True
        Me.Profinet1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Profinet1.FileMenu_ = True
        Me.Profinet1.LoadSettings_ = Nothing
        Me.Profinet1.Location = New System.Drawing.Point(0, 0)
        Me.Profinet1.Name = "Profinet1"
        Me.Profinet1.PlcIpAddress__ = Nothing
        Me.Profinet1.PlcName_ = Nothing
        Me.Profinet1.PlcPortAddress_ = CType(0, UShort)
        Me.Profinet1.PollInterval_ = CType(0, UShort)
        Me.Profinet1.Size = New System.Drawing.Size(591, 333)
        Me.Profinet1.StatusStrip_ = True
        Me.Profinet1.TabIndex = 0
        Me.Profinet1.ToolStrip_ = True
        Me.Profinet1.TreeviewMenu_ = True
        '
        'profinetcom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Profinet1)
        Me.Name = "profinetcom"
        Me.Size = New System.Drawing.Size(591, 333)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Profinet1 As Profinet.Profinet

End Class
