' Holds the state of a UserControl that talks to a device through a TcpClient and its network
' stream, keeping send and receive byte buffers, per-group arrays and connection flags in fields.
' The constructor builds the designer controls and then calls Acılıs, and Dispose releases the
' designer component container before the base control.
Imports System.Threading
Imports System.Net.Sockets

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Profinet
    Inherits UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn

    Private QueryNo As Integer
    Private GroupMenuEnb As Boolean = True
    Private DataGridMenuEnb As Boolean = True
    ''' <summary>
    ''' VB array bounds are upper indices, so GroupCycle(128) and GroupFirstRow(128) each hold 129
    ''' elements, 0 through 128.
    ''' </summary>
    Private GroupCycle(128) As Integer
    Private GroupFirstRow(128) As Integer
    Private GroupEnable(1) As Boolean
    Private GroupName(1) As String
    Private GroupCnt As Byte
    Private GroupCycCnt As Byte
    Private RowNo_ As Integer
    Private Senkron(1) As Integer
    Private SenkronBlok As Boolean
    Private Step_ As Byte
    Private QueryCnt As Integer
    Private YazVar(0) As Boolean
    Private YazRowNo(0) As Integer
    Private NotAvaTagName(0) As String
    Private ReadValueBlok(0) As Boolean
    Private TimeOutCnt As Integer
    Private QueryWait As Byte
    Private SendQuery As String
    ''' <summary>
    ''' An upper bound of -1 makes an empty array, not Nothing, so Length is 0 and loops over it run
    ''' zero times.
    ''' </summary>
    Public ServerIpArray(-1) As String
    Public ServerIp2Array(-1) As String
    Private RedanduntIpSira As Boolean
    Public LastGoodValueTime(-1) As DateTime
    'Main Driver
    Friend TcpNext As Boolean
    Friend Tcpilk As Byte
    Friend BadCountTcp As Long
    'Query
    Friend start_byte_1(21) As Byte
    Friend start_byte_2(24) As Byte
    Friend send_byte(30) As Byte
    ''' <summary>
    ''' Each receive buffer holds 513 bytes, indices 0 to 512.
    ''' </summary>
    Friend Byt_Rcv(512) As Byte
    Friend Byt_Rcv2(512) As Byte
    Friend poke As UInt16
    Friend HataSayac As Byte
    Friend HataBySayac As Byte
    Friend Talep_BeklenenByt_ As Integer
    Dim TcpRcv2 As TcpRcv
    ''' <summary>
    ''' The TcpClient is created with the control but is not connected by this declaration.
    ''' </summary>
    Dim profinet_device As New TcpClient
    Dim stream As NetworkStream
    Dim Baglanti As IAsyncResult
    Dim QueryTime As DateTime
    Dim PduBoyu As Integer
    Dim HbError As Boolean
    'DataGridView2
    Public ConFault As Boolean
    Public AutoStart_ As Boolean
    Public Connection_ As Boolean
    Public MainTagIndex() As Integer ' kanal ayarı ben kullandım bu array de her sırada asil kanal no var
    Dim DerlemeZaman As DateTime = Now

    Public Sub New()
        InitializeComponent()
        Acılıs()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The AndAlso check skips the call when components is Nothing, and components are
            ' released only when disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base disposal run even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
