' Holds program-wide shared state: a revision string, a structure with a pump's network, status
' and clock fields, one current pump record, and two TCP clients with two network streams, all
' reachable from anywhere in the assembly.
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.VisualBasic.FileIO

Module Module1

    Friend Const VbSwRev As String = "1.06"          'This is the rev of VB code

    ''' <summary>
    ''' PumpData is a value type, so assigning it copies every field rather than sharing one record.
    ''' </summary>
    Structure PumpData
        Dim PumpDataValid As Boolean
        Dim IPaddress As String
        Dim Node As String
        Dim PumpOnline As Boolean
        Dim IOfailCount As Integer

        Dim ID1 As Integer
        Dim ID2 As Integer
        Dim ID3 As Integer

        Dim Port As Integer

        Dim SubnetMask3 As Integer
        Dim SubnetMask2 As Integer
        Dim SubnetMask1 As Integer
        Dim SubnetMask0 As Integer

        Dim Gateway3 As Integer
        Dim Gateway2 As Integer
        Dim Gateway1 As Integer
        Dim Gateway0 As Integer


        'Clock Data
        Dim Hour As Integer
        Dim Minute As Integer
        Dim Second As Integer
        Dim Year As Integer
        Dim Month As Integer
        Dim Day As Integer
        Dim DateAndTime As String
    End Structure
    ''' <summary>
    ''' Public rather than Friend, so this field is visible outside the assembly too.
    ''' </summary>
    Public strCurPath As String
    Friend CurrentPumpData As PumpData             'Used to store pump parameters


    Friend tcpCon As TcpClient
    Friend tcpConTLS As TcpClient

    Friend Stream As NetworkStream
    Friend FileStream As NetworkStream


End Module
