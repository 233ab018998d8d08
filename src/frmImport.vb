''' <summary>
''' Lists a measurement log written by frmMain.MeasFile and, on OK, turns its rows into program rows
''' in frmControl: measured voltage and current, the seconds to the next sample as time, ステップ.
''' </summary>
Public Class frmImport
    Public Property FilePath As String

    ''' <summary>
    ''' A measurement row has an elapsed column h:mm:ss (hours may pass 24) and numeric voltage and
    ''' current. Title lines, which come again after a restart, and any other line are skipped.
    ''' </summary>
    Private Sub frmImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lstCell As New List(Of String())
        Dim lstElapsed As New List(Of Long)
        Dim strCell() As String
        Dim strHms() As String
        Dim dblValue As Double
        Dim lngTime As Long = 0
        Dim index As Integer

        Try
            For Each strLine As String In IO.File.ReadAllLines(FilePath, System.Text.Encoding.UTF8)
                strCell = strLine.Split(","c)
                If strCell.Length < 5 Then Continue For
                If Not System.Text.RegularExpressions.Regex.IsMatch(strCell(1), "^\d+:\d\d:\d\d$") Then Continue For
                If Not (Double.TryParse(strCell(3), dblValue) And Double.TryParse(strCell(4), dblValue)) Then Continue For

                strHms = strCell(1).Split(":"c)
                lstElapsed.Add(CLng(strHms(0)) * 3600 + CLng(strHms(1)) * 60 + CLng(strHms(2)))
                lstCell.Add(strCell)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message & " Import:Exception", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End Try

        If lstCell.Count = 0 Then
            MessageBox.Show("測定データがありません。" & vbCrLf & "測定データのファイルを選択してください。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Return
        End If

        Dim dgvRow(lstCell.Count - 1) As DataGridViewRow

        ' Each row's time runs to the next sample. The last row keeps the interval before it, and a
        ' single row gets 0.
        For index = 0 To lstCell.Count - 1
            If index < lstCell.Count - 1 Then
                lngTime = lstElapsed(index + 1) - lstElapsed(index)
            End If
            dgvRow(index) = New DataGridViewRow
            dgvRow(index).CreateCells(DataGridView1, lstCell(index)(0), lstCell(index)(1), lstCell(index)(3), lstCell(index)(4), lngTime.ToString)
        Next
        ' One AddRange: Rows.Add row by row takes minutes for a full 65000-row log under Mono.
        DataGridView1.Rows.AddRange(dgvRow)
    End Sub

    ''' <summary>
    ''' Fills frmControl's program as frmMain.OpenEditFile does, then marks it edited.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim index As Integer
        Dim intCol As Integer

        frmControl.blnCheckCell = False
        frmControl.ProgramEditNew()

        For index = 0 To DataGridView1.Rows.Count - 1
            For intCol = 0 To 2
                frmControl.intCol = intCol
                frmControl.intRow = index
                frmControl.CellDataCheck(CStr(DataGridView1.Rows(index).Cells(intCol + 2).Value))
            Next
            frmControl.DataGridCol3(index) = "ステップ"
        Next

        frmControl.TextBoxDataCheck()
        frmControl.blnCheckCell = True
        frmControl.Check_Prog()
        frmControl.mblnEdit = True

        Me.DialogResult = DialogResult.OK
    End Sub
End Class
