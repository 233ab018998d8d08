' Per-socket state: the connection, its receive buffer and a text accumulator.
Imports System.Net.Sockets
Imports System.Text

Public Class StateObject
        Public sock As Socket = Nothing
        Public Const buffsize As Integer = 1024
        ''' <summary>
        ''' VB array bounds are inclusive, so this holds 1025 bytes.
        ''' </summary>
        Public bytBuff(buffsize) As Byte
        Public sb As New StringBuilder(buffsize)
End Class
