''' <summary>
''' The network-properties dialog that Network_Click (Profinet.GroupMenuAndChecks.vb) fills from the
''' root node text and reads back after OK.
''' </summary>
Public Class NetProperties

End Class
