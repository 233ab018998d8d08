' STAND-IN UNIT: not the power supply. A device is not rebuilt; this small program plays one unit
' on a loopback TCP port so that the program's own link code runs end to end. It follows
' shared/device-protocol.md: it answers only the queries there, one line each (CR LF), and only
' while its address is selected; setting commands get no answer.
'
' Usage: mono StandInUnit.exe <port> <address> <model name> <rating letter> <load resistance R>
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Module StandInUnit
    Private ReadOnly inv As CultureInfo = CultureInfo.InvariantCulture

    Private intAddr As Integer
    Private strModel As String
    Private strRating As String
    Private dblLoad As Double

    ''' <summary>
    ''' Address selected by the last A&lt;n&gt;; -1 for none. A0 selects every unit for settings.
    ''' </summary>
    Private intSelected As Integer = -1
    Private blnOutput As Boolean
    Private lngAlarm As Long
    Private dblVoltSet As Double
    Private dblCurrSet As Double
    ' Start-up protection limits, inside the ranges of both ratings.
    Private dblOvp As Double = 44
    Private dblOcp As Double = 2.75

    Sub Main(ByVal args As String())
        Dim intPort As Integer = CInt(args(0))
        intAddr = CInt(args(1))
        strModel = args(2)
        strRating = args(3)
        dblLoad = Double.Parse(args(4), inv)

        Dim listener As New TcpListener(IPAddress.Loopback, intPort)
        listener.Start()
        Console.WriteLine("stand-in unit " & strModel & " at address " & intAddr & " on 127.0.0.1:" & intPort)
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                intSelected = -1
                Try
                    Dim stream As NetworkStream = client.GetStream()
                    Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
                    Dim writer As New StreamWriter(stream, Text.Encoding.ASCII)
                    writer.NewLine = vbCrLf
                    writer.AutoFlush = True
                    Do
                        Dim strLine As String = reader.ReadLine()
                        If strLine Is Nothing Then Exit Do
                        For Each strCmd As String In strLine.Split(","c)
                            Dim strReply As String = Execute(strCmd.Trim())
                            If strReply IsNot Nothing Then writer.WriteLine(strReply)
                        Next
                    Loop
                Catch ex As IOException
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' Runs one command and returns its reply, or Nothing for a command that gets none.
    ''' </summary>
    Private Function Execute(ByVal strCmd As String) As String
        If strCmd.Length > 1 AndAlso strCmd(0) = "A"c AndAlso Char.IsDigit(strCmd(1)) Then
            intSelected = CInt(strCmd.Substring(1))
            Return Nothing
        End If
        If intSelected <> intAddr AndAlso intSelected <> 0 Then Return Nothing

        Select Case strCmd
            Case "@TK18" : Return Reply(strModel)
            Case "@TK17" : Return Reply(strRating)
            Case "TK0" : Return Reply(Num(dblVoltSet) & "," & Num(dblCurrSet))
            Case "TK9" : Return Reply(Num(dblOvp) & "," & Num(dblOcp))
            Case "TK5"
                Dim dblV As Double, dblA As Double
                Measure(dblV, dblA)
                Return Reply(Num(dblV) & "," & Num(dblA))
            Case "TK4" : Return Reply(Status().ToString(inv))
            Case "OT1", "OUTP ON" : blnOutput = True
            Case "OT0" : blnOutput = False
            Case "AR1" : lngAlarm = 0
        End Select

        If strCmd.StartsWith("OV") Then dblVoltSet = Value(strCmd.Substring(2))
        If strCmd.StartsWith("OC") Then dblCurrSet = Value(strCmd.Substring(2))
        If strCmd.StartsWith("LV") Then dblOvp = Value(strCmd.Substring(2))
        If strCmd.StartsWith("LC") Then dblOcp = Value(strCmd.Substring(2))
        If strCmd.StartsWith("VOLT ") Then dblVoltSet = Value(strCmd.Substring(5))
        If strCmd.StartsWith("CURR ") Then dblCurrSet = Value(strCmd.Substring(5))
        Return Nothing
    End Function

    ''' <summary>
    ''' Queries are answered only while this unit's own address is selected, not for A0.
    ''' </summary>
    Private Function Reply(ByVal str As String) As String
        If intSelected = intAddr Then Return str
        Return Nothing
    End Function

    ''' <summary>
    ''' Output into the load R: CV while Vset / R fits under Aset, else CC. A value above OVP or
    ''' OCP switches the output off and latches the alarm until AR1.
    ''' </summary>
    Private Sub Measure(ByRef dblV As Double, ByRef dblA As Double)
        dblV = 0 : dblA = 0
        If Not blnOutput Then Return
        If dblVoltSet / dblLoad <= dblCurrSet Then
            dblV = dblVoltSet : dblA = dblV / dblLoad
        Else
            dblA = dblCurrSet : dblV = dblCurrSet * dblLoad
        End If
        If dblV > dblOvp Then lngAlarm = lngAlarm Or &H10
        If dblA > dblOcp Then lngAlarm = lngAlarm Or &H8
        If lngAlarm <> 0 Then
            blnOutput = False
            dblV = 0 : dblA = 0
        End If
    End Sub

    Private Function Status() As Long
        Dim dblV As Double, dblA As Double
        Measure(dblV, dblA)
        Dim lngStat As Long = lngAlarm
        If blnOutput Then
            lngStat = lngStat Or &H1
            lngStat = lngStat Or If(dblVoltSet / dblLoad <= dblCurrSet, &H40, &H20)
        End If
        Return lngStat
    End Function

    Private Function Num(ByVal dbl As Double) As String
        Return dbl.ToString("0.000", inv)
    End Function

    Private Function Value(ByVal str As String) As Double
        Return Val(str)
    End Function
End Module
