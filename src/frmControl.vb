Public Class frmControl
    Public intProgEnd As Integer = -1
    Public blnCheckCell As Boolean = True
    Public blnGlobalOutp As Boolean = False
    Public mblnEdit As Boolean = False
    Public intCol As Integer
    Public intRow As Integer
    Public DataGridCol0(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public DataGridCol1(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public DataGridCol2(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public DataGridCol3(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public prCtrl(frmMain.PRG_ROW_SHOW_MAX - 1) As frmMain.ProgramRow
    Friend WithEvents chkProgStop As New CheckBox
    Friend WithEvents CheckBox1 As New CheckBox
    Friend WithEvents txtOvp As New TextBox
    Friend WithEvents txtOcp As New TextBox
    Friend WithEvents txtPrgLoop As New TextBox
    Friend WithEvents txtElapsedTime As New TextBox
    Friend WithEvents txtVoltUp As New TextBox
    Friend WithEvents txtVoltLo As New TextBox
    Friend WithEvents txtCurrUp As New TextBox
    Friend WithEvents cmbPrgMode As New ComboBox
    Friend WithEvents cmbAddr As New ComboBox
    Friend WithEvents DataGridView1 As New DataGridView

    Public Sub frmControlInitialize(ByVal psp As frmMain.PowerSupplyProperty)
    End Sub
    Public Sub ProgramEditNew()
    End Sub
    Public Sub CellDataCheck(ByVal str As String)
    End Sub
    Public Sub TextBoxDataCheck()
    End Sub
    Public Sub Check_Prog()
    End Sub
    Public Sub cmbAddr_Enab_True()
    End Sub
    Public Sub Control_Enable_True()
    End Sub
    Public Sub Control_Enable_False()
    End Sub
    Public Sub Get_PrgStop()
    End Sub
    Public Sub Get_OutOn()
    End Sub
    Public Sub Get_OutOff()
    End Sub
    Public Sub DefaultLocation()
    End Sub
End Class
