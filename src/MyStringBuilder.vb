' Accumulates text that arrives in pieces and returns one CRLF-terminated line per SetData call,
' keeping the remainder buffered.
Imports System.Text

Public Class MyStringBuilder
    'Variables
    Private sb As StringBuilder

    Public Sub New()
        sb = New StringBuilder(1024)
        sb.Length = 0
    End Sub

    Public Function sbString() As String
        Return sb.ToString
    End Function

    Public Function Length() As Integer
        Return sb.Length
    End Function

    Public Function SetData(ByVal data As String) As String
        sb.Append(data)

        ' Only the first CRLF counts, so any later complete lines wait for another call.
        Dim intEndOfLine As Integer = sb.ToString.IndexOf(Chr(13) & Chr(10))
        Dim strNewData As String

        If (intEndOfLine >= 0) Then
            strNewData = sb.ToString.Substring(0, intEndOfLine)

            ' For "ab" CRLF "cd", this returns "ab" and keeps "cd".
            sb.Remove(0, intEndOfLine + 2)
            Return strNewData
        Else
            ' Chr(0) means no complete line has arrived yet.
            Return Chr(0)
        End If
    End Function

    Public Sub Clear()
        sb.Clear()
    End Sub
End Class
