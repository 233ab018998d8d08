' Controls a programmable power supply from an MDI main window. The window checks the license,
' opens one serial or TCP link, and starts four worker threads that share this class's fields.
' Commands travel through qSend: the UI, the program runner and the poller enqueue SendReq values.
' DataSend writes them one at a time and blocks on receiveDone until either DataAnalyze (posted to
' the UI thread by the receive handlers) or a Timer_Tick timeout releases it; ssnStat tells
' DataAnalyze which request a reply answers. ControlManager polls measurements about every 100 ms,
' applies start, pause and stop requests to a program of timed rows, and hands samples to
' MeasFile, which appends them to read-only CSV files. InitializeSequence must run first;
' Reconnect joins the threads before reopening the link, and FormClosed sets APP_OFFLINE so every
' worker loop ends.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Class frmMain
    'デリゲート定義
    Private Delegate Sub DataAnalyzeDelegate(ByVal str As String)
    Public Delegate Sub FreeCmdDelegate(ByVal str As String)
    ''' <summary>
    ''' ProgramRun uses this delegate to run ProgramEndTofrmControl on the UI thread when the last
    ''' loop of a program ends.
    ''' </summary>
    Private Delegate Sub ProgramEndDelegate()
    ''' <summary>
    ''' DataSend uses this delegate to run cmbAddr_Access on the UI thread after it declares the
    ''' link lost.
    ''' </summary>
    Private Delegate Sub frmControlcmbAddrDelegate()

    '-----------------------------------------------------------------------
    'Option定数
    Public Const APP_NAME As String = "LinkAnyArts-SC2 KX - "
    ''' <summary>
    ''' cpConfig.intInterface holds one of these two values. Every Select Case on it handles both
    ''' transports and ignores any other value.
    ''' </summary>
    Public Const IF_RS232C As Integer = 0
    Public Const IF_TCPIP As Integer = 1
    Public Const PARA_MAX As Integer = 10
    ''' <summary>
    ''' This is the upper bound of the pspPS array, so device addresses 0 to 50 each have a slot, 51
    ''' in all.
    ''' </summary>
    Public Const DEV_ADDR_MAX As Integer = 50
    ''' <summary>
    ''' These are the values of ProgramRow.intCtrl that ProgramControl branches on: output off, step
    ''' to the row's setpoints, or ramp to them over the row's time.
    ''' </summary>
    Public Const PRG_OFF As Integer = 0
    Public Const PRG_STEP As Integer = 1
    Public Const PRG_SWEEP As Integer = 2
    ''' <summary>
    ''' The save and load loops use PRG_ROW_MAX as the last index. For 0 To &amp;HFFFFF covers
    ''' 1048576 rows, which is exactly the PRG_ROW_SHOW_MAX elements of prPrgData.
    ''' </summary>
    Public Const PRG_ROW_MAX As Integer = &HFFFFF   'プログラムデータ上限：1048575行
    Public Const PRG_ROW_SHOW_MAX As Integer = &H100000  'プログラムデータ表示行：1048576行
    Public Const PRG_LOOP_MAX As Integer = 9999
    Public Const PRG_TIME_MAX As Integer = 9999
    ''' <summary>
    ''' MeasFile writes this many data rows into one CSV file before it moves on to the next file
    ''' index.
    ''' </summary>
    Public Const MEAS_COUNT_MAX As Integer = 65000
    Public Const TIM_MEAS As Integer = 100  '100ms間隔で測定状態送信
    ''' <summary>
    ''' DataSend loads TIM_TMO_ADDR or SW_MANU_SWEEP into tmManage.lngTmo, and Timer_Tick lowers it
    ''' by one per tick. They are therefore reply timeouts counted in timer ticks: the short one for
    ''' the identity query and the long one for every other request.
    ''' </summary>
    Public Const TIM_TMO_ADDR As Integer = 10
    Public Const TIM_TMO As Integer = 100
    Public Const TIM_MEAS_FILE As Long = 1000
    Public Const SW_MANU_SWEEP As Long = 100 '手動スイープ間隔
    Public Const OUT_OFF As Integer = 0
    Public Const OUT_ON As Integer = 1
    ''' <summary>
    ''' These are the values of ProgramManage.intMode. They decide whether voltage or current is set
    ''' first in ProgramControl and which quantity a sweep row ramps.
    ''' </summary>
    Public Const MODE_CV As Integer = 0
    Public Const MODE_CC As Integer = 1
    ''' <summary>
    ''' The "OUTP:MODE 2" and "OUTP:MODE 3" commands that ProgramControl sends for device-side
    ''' sweeps use the values of CV_SLEWRATE and CC_SLEWRATE.
    ''' </summary>
    Public Const CV_FAST As Integer = 0
    Public Const CC_FAST As Integer = 1
    Public Const CV_SLEWRATE As Integer = 2
    Public Const CC_SLEWRATE As Integer = 3
    ''' <summary>
    ''' These are the indexes stored in the settings. InitializeSequence maps them to 2400, 9600 or
    ''' 38400 baud, and maps any other index to 9600.
    ''' </summary>
    Public Const COM_RATE2400 As Integer = 0
    Public Const COM_RATE9600 As Integer = 1
    Public Const COM_RATE38400 As Integer = 2
    ''' <summary>
    ''' These values are cast straight to IO.Ports.Parity, whose None, Odd and Even members are also
    ''' 0, 1 and 2.
    ''' </summary>
    Public Const COM_PARITY_NONE As Integer = 0
    Public Const COM_PARITY_ODD As Integer = 1
    Public Const COM_PARITY_EVEN As Integer = 2
    ''' <summary>
    ''' DataSend resends after each timeout until the count reaches 0. A value of 5 therefore allows
    ''' up to 6 sends of one request, and 4 for WAIT_ACK_ADDR allows up to 5.
    ''' </summary>
    Public Const SEND_RETRY_MAX As Integer = 5 '送受信リトライ回数
    Public Const SEND_RETRY_MAX_ADDR As Integer = 4

    ''' <summary>
    ''' These are bit masks tested with And against the status number from the TK4 reply. For
    ''' example, a status of &amp;H48 has both the CV bit and the OCP bit set.
    ''' </summary>
    Public Const STAT_CV_STS As Long = &H40                               ' CV Status
    Public Const STAT_CC_STS As Long = &H20                               ' CC Status
    Public Const STAT_OVP_ALM As Long = &H10                              ' OVP Alarm
    Public Const STAT_OCP_ALM As Long = &H8                               ' OCP Alarm
    Public Const STAT_PL_STS As Long = &H4                                ' Power Limit Status
    Public Const STAT_OHP_ALM As Long = &H2                               ' OHP Alarm
    Public Const STAT_PON_STS As Long = &H1                               ' Power On Status

    ''' <summary>
    ''' Encrypt and Decrypt use the UTF-8 bytes of these two constants. With KeySize and BlockSize
    ''' set to 128, each must encode to exactly 16 bytes.
    ''' </summary>
    Private Const AES_IV As String = "<AES_IV_16CHARS>"
    Private Const AES_KEY As String = "<AES_KEY_16CHAR>"

    ''' <summary>
    ''' BeginControlUpdate and EndControlUpdate send this Win32 message to pause and resume painting
    ''' of a control.
    ''' </summary>
    Public Const WM_SETREDRAW As Integer = &HB

    '-----------------------------------------------------------------------
    Public blnControl_Ena As Boolean = False
    ''' <summary>
    ''' The two step sizes are written to the settings by frmMain_Closing.
    ''' </summary>
    Public dblVoltStep As Decimal
    Public dblCurrStep As Decimal
    ''' <summary>
    ''' This flag starts from the chkProgStop setting, and chkProgStop_CheckedChanged updates it.
    ''' When it is True, ProgramEndTofrmControl switches the output off after the last loop of a
    ''' program.
    ''' </summary>
    Public blnProgOutp As Boolean = My.Settings.Item("chkProgStop")

    ''' <summary>
    ''' intAppStat holds one of these values and every thread reads it. APP_INIT lasts until the
    ''' identity handshake ends. STOP, RUN and PAUSE form ControlManager's program state machine.
    ''' APP_OFFLINE makes each worker loop return.
    ''' </summary>
    Public Enum AppStateNum As Integer
        APP_INIT = 0
        APP_PROGRAM_STOP = 1
        APP_PROGRAM_RUN = 2
        APP_PROGRAM_PAUSE = 3
        APP_ALARM = 4
        APP_OFFLINE = 5
    End Enum

    ''' <summary>
    ''' pcProgramCtrl acts as a one-slot request box. ProgramStart, ProgramStop and ProgramPause
    ''' write it, and ControlManager consumes it by setting it back to CTRL_NONE.
    ''' </summary>
    Public Enum ProgramCtrlNum As Integer
        CTRL_NONE = 0
        CTRL_START = 1
        CTRL_STOP = 2
        CTRL_PAUSE = 3
    End Enum

    ''' <summary>
    ''' Each queued command carries one of these tags. DataSend copies the tag into ssnStat so
    ''' DataAnalyze knows what the next reply answers. RECONNECT and WAIT_ACK also change how
    ''' DataSend itself treats the entry.
    ''' </summary>
    Public Enum SendStateNum As Integer
        FW_VER = 0
        SYST_SINK = 1
        OUTP_MODE = 2
        VOLT_SLEW_RIS = 3
        VOLT_SLEW_FALL = 4
        CURR_SLEW_RIS = 5
        CURR_SLEW_FALL = 6
        OUTP_DEL_ON = 8
        OUTP_DEL_OFF = 9
        SYST_TRIP_MODE = 10
        OUTP_EXT_MODE = 11
        MEAS_MVAV = 12
        MEAS_CORR_MODE = 13
        SYST_PRES_MODE = 50
        OUTP_HOT = 51
        SYST_MON_MODE = 52
        SYST_KEYL_MODE = 53
        MEM_REC_MODE = 54
        DEV_ADDR = 60
        SYST_COMM_SER_BAUD = 61
        SYST_COMM_SER_PAR = 62
        SYST_CONT_VOLT_MODE = 70
        SYST_CONT_CURR_MODE = 71
        RES = 72
        SYST_SER = 73
        ALM_CONT_CV = 74
        ALM_CONT_CC = 75
        ALM_CONT_PL = 76
        FUNCTION_END = 80
        WAIT_ACK_ADDR = 100
        WAIT_ACK = 101
        REQ_MEAS_VOLT = 102
        REQ_MEAS_CURR = 103
        REQ_MEAS_STAT = 104
        REQ_IDN = 105
        REQ_DELTA_R = 106
        REQ_TK17 = 107
        REQ_VOLT = 108
        REQ_CURR = 109
        REQ_OVP = 110
        REQ_OCP = 111
        REQ_OUT = 112
        REQ_MODE = 113
        REQ_FREE = 114
        NOT_WAIT = 115
        ACK_ON = 116
        ACK_OFF = 117
        REQ_VOLT_RESET = 120
        REQ_TK8_INIT = 121
        REQ_TK8 = 122
        REQ_TK9 = 123
        REQ_TK14 = 124
        REQ_TK15 = 125
        RECONNECT = 200
    End Enum

    ''' <summary>
    ''' Load and InitializeSequence fill this structure from My.Settings. intComRate is derived from
    ''' intComRateIndex, and GetConfig and SetConfig copy the whole value.
    ''' </summary>
    Public Structure ConfigParam
        Public intInterface As Integer
        Public strComName As String
        Public intComRateIndex As Integer
        Public intComRate As Integer
        Public intComParity As Integer
        Public strHostIp As String
        Public intHostPort As Integer
        Public intSampSec As Integer
        Public strFilePath As String
        Public blnFileSave As Boolean
        Public strHddLabel As String
        Public strLicenseKey As String
        Public strInstDate As String
    End Structure

    ''' <summary>
    ''' This holds the sample that ControlManager fills and MeasFile writes, plus the file counters.
    ''' lngCount runs from 1 to 65000 within one file and intFileIndex from 1 to 9999. dtStartDate
    ''' names the file and is the base of the elapsed-time column.
    ''' </summary>
    Public Structure MeasureFile
        Public blnMeasFileEna As Boolean
        Public blnInitDone As Boolean
        Public intFileIndex As Integer
        Public lngCount As Long
        Public dtSamplingDate As DateTime
        Public dtStartDate As DateTime
        Public dblMeasVolt As Double
        Public dblMeasCurr As Double
        Public dblMeasPow As Double
        Public lngStatus As Long
    End Structure

    ''' <summary>
    ''' This is the state of one device address: last setpoints, protection values, allowed ranges,
    ''' model name and latest measurements. Each *_Digit field becomes the "F" format used for every
    ''' command and display of that quantity.
    ''' </summary>
    Public Structure PowerSupplyProperty
        Public intAddr As Integer
        Public dblVolt As Double
        Public dblCurr As Double
        Public dblOvp As Double
        Public dblOcp As Double
        Public dblDeltaR As Double
        Public intOutput As Integer
        Public intOutputOld As Integer
        Public intOutMode As Integer
        Public intVolt_Digit As Integer
        Public intCurr_Digit As Integer
        Public intOvp_Digit As Integer
        Public intOcp_Digit As Integer
        Public intDeltaR_Digit As Integer
        Public dblVolt_MAX As Double
        Public dblCurr_MAX As Double
        Public dblOvp_MAX As Double
        Public dblOcp_MAX As Double
        Public dblDeltaR_MAX As Double
        Public dblVoltSlew_MAX As Double
        Public dblCurrSlew_MAX As Double
        Public dblVolt_min As Double
        Public dblCurr_min As Double
        Public dblOvp_min As Double
        Public dblOcp_min As Double
        Public dblDeltaR_min As Double
        Public dblVoltSlew_min As Double
        Public dblCurrSlew_min As Double
        Public intPara As Integer
        Public strName As String
        Public blnDeltaR_Ena As Boolean
        Public blnSlew_Ena As Boolean
        Public dblMeasVolt As Double
        Public dblMeasCurr As Double
        Public dblMeasPow As Double
        Public lngStatus As Long
    End Structure

    ''' <summary>
    ''' This is the state of a running program. intIndex is the current row and intIndexEnd the row
    ''' count. lngLoop counts passes, and a lngLoopEnd of 0 means endless. lngLap is the swProgram
    ''' reading at the last software sweep step.
    ''' </summary>
    Public Structure ProgramManage
        Public pcProgramCtrl As ProgramCtrlNum
        Public intMode As Integer
        Public intIndex As Integer
        Public intIndexEnd As Integer
        Public lngLoop As Long
        Public lngLoopEnd As Long
        Public lngLap As Long
        Public dblSlew As Double
        Public blnSrpgStop As Boolean
    End Structure

    ''' <summary>
    ''' This is one program row: target voltage and current, a PRG_* control code, and a duration in
    ''' seconds. ProgramRun converts the duration to DateTime ticks by multiplying by 10^7.
    ''' </summary>
    Public Structure ProgramRow
        Public dblVolt As Double
        Public dblCurr As Double
        Public intCtrl As Integer
        Public dblTime As Double
    End Structure

    ''' <summary>
    ''' This is one queued command: its text without a line ending, and the tag that decides how
    ''' DataSend waits and how DataAnalyze reads the reply.
    ''' </summary>
    Public Structure SendReq
        Public Cmd As String
        Public State As SendStateNum
    End Structure

    ''' <summary>
    ''' These soft limits come from the settings. ToolStripStatusLabel1_change shows them next to
    ''' the rated range, with three decimals.
    ''' </summary>
    Public Structure SoftwareLimit
        Public blnSoftVoltLim As Boolean
        Public dblSoftVoltMAX As Double
        Public dblSoftVoltmin As Double
        Public blnSoftCurrLim As Boolean
        Public dblSoftCurrMAX As Double
        Public dblSoftCurrmin As Double
    End Structure

    ''' <summary>
    ''' These are the conditions that switch the output off: an elapsed-time limit in ms, an upper
    ''' voltage, a lower voltage (armed through blnVoltLower_Act) and an upper current.
    ''' blnStopEvent_Ena gates all of them.
    ''' </summary>
    Public Structure StopEvent
        Public blnStopEvent_Ena As Boolean
        Public dtStartTime As DateTime
        Public blnVoltUpper_Ena As Boolean
        Public dblVoltUpper As Double
        Public blnVoltLower_Ena As Boolean
        Public blnVoltLower_Act As Boolean
        Public dblVoltLower As Double
        Public blnCurrUpper_Ena As Boolean
        Public dblCurrUpper As Double
        Public blnElapsedTime_Ena As Boolean
        Public tsElapsedTime As TimeSpan
        Public swElapsedTime As Stopwatch
        Public lngElapsedTime As Long
    End Structure

    ''' <summary>
    ''' lngTmo is the reply timeout in Timer ticks and is 0 when no wait is armed. lngDebug paces
    ''' the refresh of the debug window.
    ''' </summary>
    Public Structure TimeManager
        Public lngMeas As Long
        Public lngTmo As Long
        Public lngDebug As Long
    End Structure

    '-----------------------------------------------------------------------
    '送信制御
    Private epHost As System.Net.IPEndPoint
    ''' <summary>
    ''' TcpClient_Initialize replaces this socket with a new one each time a TCP link is opened.
    ''' </summary>
    Private sockClient As System.Net.Sockets.Socket
    Private soClientRcv As New StateObject
    Private soClientSnd As New StateObject
    ''' <summary>
    ''' This builder gathers received text across serial and socket reads. Each SetData call adds
    ''' text and returns the piece to hand on, and Reconnect clears any leftover partial text.
    ''' </summary>
    Private sbRcvData As New MyStringBuilder
    ''' <summary>
    ''' This is the only command queue. Many threads enqueue, and only DataSend dequeues, except
    ''' when Reconnect drains it.
    ''' </summary>
    Private qSend As New System.Collections.Concurrent.ConcurrentQueue(Of SendReq)

    ''' <summary>
    ''' This is the tag of the request in flight. DataSend writes it before sending; DataAnalyze
    ''' reads it on the UI thread, and ControlManager reads it to notice a RECONNECT.
    ''' </summary>
    Private ssnStat As SendStateNum
    ''' <summary>
    ''' This is the next periodic poll that ControlManager will enqueue. The poll sequence starts
    ''' with the measured voltage and current.
    ''' </summary>
    Private ssnMeas As SendStateNum = SendStateNum.REQ_MEAS_VOLT
    Private intRetry As Integer = 0
    ''' <summary>
    ''' Timer_Tick sets this flag when lngTmo runs out, and DataSend clears it before each wait.
    ''' InitialSequence reads it to tell a failed identity query from a successful one.
    ''' </summary>
    Private blnRcvTimeOut As Boolean = False
    ''' <summary>
    ''' Three things set receiveDone to release DataSend from its wait: DataAnalyze on a reply,
    ''' Timer_Tick on a timeout, and FormClosed or GetTypeParam on shutdown.
    ''' </summary>
    Private receiveDone As New Threading.ManualResetEvent(False)
    Private sendReady As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' This event wakes InitialSequence once the identity query has ended. DataAnalyze sets it on a
    ''' reply, and DataSend sets it when retries run out or the link is lost.
    ''' </summary>
    Private respDevice As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' ControlManager sets this event once per sample time, and MeasFile waits on it. FormClosed
    ''' also sets it so MeasFile wakes, sees APP_OFFLINE and returns.
    ''' </summary>
    Private fileReady As New Threading.ManualResetEvent(False)
    ''' <summary>
    ''' DataSend sets this event when it takes the RECONNECT entry or gives up on the link.
    ''' Reconnect waits on it for up to 10 seconds.
    ''' </summary>
    Private respReconnect As New Threading.ManualResetEvent(False)

    ''' <summary>
    ''' A Thread object can be started only once, so Reconnect replaces these fields with new
    ''' objects before starting them again.
    ''' </summary>
    Private thDataSend As New Threading.Thread(AddressOf DataSend)
    Private thCtrlMan As New Threading.Thread(AddressOf ControlManager)
    Private thInitSeq As New Threading.Thread(AddressOf InitialSequence)
    Private thMeasFile As New Threading.Thread(AddressOf MeasFile)
    Public thReconnect As New Threading.Thread(AddressOf Reconnect)

    ''' <summary>
    ''' This array is indexed by device address. Code in this class only reads or writes the slot at
    ''' intDevAddr.
    ''' </summary>
    Private pspPS(DEV_ADDR_MAX) As PowerSupplyProperty
    ''' <summary>
    ''' DataAnalyze rebuilds this alarm text from each status reply, and MeasFile copies it into the
    ''' log's status column.
    ''' </summary>
    Friend sbPsStatus As New Text.StringBuilder(64)
    ''' <summary>
    ''' This is the current device address. It starts at 1, InitPsParam resets it to 1, and
    ''' SetDevAddr changes it.
    ''' </summary>
    Private intDevAddr As Integer = 1
    ''' <summary>
    ''' SetProgramParam copies the program rows in here. The array has 1048576 elements, indexes 0
    ''' to &amp;HFFFFF.
    ''' </summary>
    Private prPrgData(PRG_ROW_SHOW_MAX - 1) As ProgramRow
    Private pmPrgManage As ProgramManage

    Private tmManage As TimeManager

    Public intAppStat As AppStateNum = AppStateNum.APP_INIT

    ''' <summary>
    ''' Load fills the license fields and InitializeSequence fills the rest. Reconnect reads the
    ''' transport fields again each time it opens a link.
    ''' </summary>
    Private cpConfig As ConfigParam = Nothing
    ''' <summary>
    ''' ControlManager writes the sample fields and MeasFile reads them. SetOutput and
    ''' ProgramRunOnce reset dtStartDate.
    ''' </summary>
    Public mfLogData As MeasureFile = Nothing
    Private seStopEvent As StopEvent = Nothing
    Public SWLimit As SoftwareLimit = Nothing

    '-----------------------------------------------------------------------
    Public Function_Num As SendStateNum = SendStateNum.FW_VER
    Public intFunction_Addr As Integer
    Public strSlewVolt_Max As String = "0"
    Public strSlewCurr_Max As String = "0"
    Public strRes_Max As String = "0"
    Public blnFOption_Ena As Boolean = False
    Public blnIOption_Ena As Boolean = False
    Public strDevice_Info As String = ""

    ''' <summary>
    ''' This is the current log file path. MeasFile's sbFilePath refers to this same StringBuilder
    ''' object, so the field always shows the file being written.
    ''' </summary>
    Private strfilepath As New System.Text.StringBuilder(1024)
    ''' <summary>
    ''' This stopwatch measures time within the current program row. Pausing stops it, stopping
    ''' resets it, and each new row restarts it.
    ''' </summary>
    Private swProgram As Stopwatch = Stopwatch.StartNew
    ''' <summary>
    ''' This stopwatch measures how long each Timer_Tick takes; the result is kept in sbMainTimer
    ''' for TP06.
    ''' </summary>
    Private swMainTimer As Stopwatch = Stopwatch.StartNew
    Private sbMainTimer As New System.Text.StringBuilder(256)
    Private sbProgramFileName As New System.Text.StringBuilder(1024)
    ''' <summary>
    ''' Once this flag is True, DataSend writes WAIT_ACK commands without waiting for a reply.
    ''' InitialSequence sets it after a good identity reply; InitPsParam and a lost link clear it.
    ''' </summary>
    Private blnAckOff As Boolean = False
    Private swDebugTimer As Stopwatch = Stopwatch.StartNew
    Public strTrialInst As String    'インストール日
    ''' <summary>
    ''' CheckStopEvent compares this elapsed time with the time limit. ProgramRunOnce treats
    ''' TimeSpan.Zero as the start of a new run.
    ''' </summary>
    Public tspnElapsedTime As TimeSpan  'タイマー
    ''' <summary>
    ''' This is the time, in DateTime ticks, at which ControlManager takes the next log sample.
    ''' </summary>
    Public lngsaveDateTime As Long  '時間記録用
    ''' <summary>
    ''' This is the time, in DateTime ticks, at which the current program row ends.
    ''' </summary>
    Private lngpreDateTime As Long
    ''' <summary>
    ''' This field holds the tick count at which a pause began, and is 0 when no pause is open.
    ''' lngPauseElapsedTime adds up the ticks spent paused.
    ''' </summary>
    Public lngPauseDateTime As Long
    Public lngPauseElapsedTime As Long

    ''' <summary>
    ''' When this flag is True, ControlManager's poll cycle adds a TK8 request every fourth poll.
    ''' </summary>
    Public blnSeqMode As Boolean
    Public blnSeqRun As Boolean
    Public blnSeqStopOff As Boolean


    '-----------------------------------------------------------------------
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load checks the runtime and the license before any port is touched. Only a passing check
        ' reaches InitializeSequence, which is where the link and the threads start.
        Me.Text = APP_NAME & "(新規作成)"

        ' Naming the UI thread "MainThread" lets it be told apart from the named worker threads in
        ' a debugger.
        If (System.Threading.Thread.CurrentThread.Name Is Nothing) Then
            System.Threading.Thread.CurrentThread.Name = ("MainThread")
        End If

        ' The license key, label and install date come from the settings. Only the key and the
        ' label are checked here.
        cpConfig.strLicenseKey = My.Settings.LicenseKey
        cpConfig.strHddLabel = My.Settings.Label
        cpConfig.strInstDate = My.Settings.Build


        ' These menus stay disabled until InitializeSequence enables them. A failed check
        ' therefore leaves them unusable for the rest of the session.
        Me.tsmiFile.Enabled = False
        Me.tsmiOption.Enabled = False
        Me.tsmiHelp.Enabled = False
        Me.tsmiAbout.Enabled = False
        Me.tsmiWindow.Enabled = False

        'フレームワークチェック
        Dim strAsmUp As String = System.Reflection.Assembly.GetExecutingAssembly.ImageRuntimeVersion
        ' IndexOf returns -1 when the runtime version string lacks "v4". In that case the message
        ' is shown and Load stops here.
        If (-1 = strAsmUp.IndexOf("v4")) Then
            MessageBox.Show("本ソフトウェアの動作には、.NET Framework 4 以上が必要です。" & vbCrLf & "お手数ですがCD-ROMから、.NET Framework をインストールして下さい。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' With no stored key, the key entry form opens as an MDI child and Load does not call
        ' InitializeSequence.
        If cpConfig.strLicenseKey = "" Then
            'ライセンスキー入力
            frmLicenseKey.StartPosition = FormStartPosition.CenterScreen
            frmLicenseKey.MdiParent = Me
            frmLicenseKey.Show()

        Else
            'ライセンスキー認証
            If frmLicenseKey.KeyCheck(cpConfig.strLicenseKey) Then
                If frmLicenseKey.GetHddLabel() = cpConfig.strHddLabel Then

                    InitializeSequence()
                Else
                    MessageBox.Show("ソフトウェアの不正コピーを検知しました。" & vbCrLf & "誤検知の恐れがある場合は、お手数ですが弊社までご連絡ください。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    intAppStat = AppStateNum.APP_OFFLINE
                End If
            Else
                MessageBox.Show("ライセンスキーが正しく認識できませんでした。" & vbCrLf & "誤認識の恐れがある場合は、お手数ですが弊社までご連絡ください。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                intAppStat = AppStateNum.APP_OFFLINE
            End If
        End If

    End Sub

    ''' <summary>
    ''' This encrypts text with 128-bit AES in CBC mode with PKCS7 padding, using UTF-16 bytes as
    ''' the plaintext, and returns Base64. Decrypt reverses each step with the same key and IV. Any
    ''' exception returns a fixed Base64 string instead of throwing.
    ''' </summary>
    Private Function Encrypt(ByVal text As String) As String
        Try
            Dim aes As New System.Security.Cryptography.AesCryptoServiceProvider()
            aes.BlockSize = 128
            aes.KeySize = 128
            aes.IV = System.Text.Encoding.UTF8.GetBytes(AES_IV)
            aes.Key = System.Text.Encoding.UTF8.GetBytes(AES_KEY)
            aes.Mode = System.Security.Cryptography.CipherMode.CBC
            aes.Padding = System.Security.Cryptography.PaddingMode.PKCS7

            ' Encoding.Unicode is UTF-16, so each character here becomes 2 bytes. For example, 8
            ' characters make 16 bytes, PKCS7 pads them to 32 bytes, and the Base64 result is 44
            ' characters.
            Dim src As Byte() = System.Text.Encoding.Unicode.GetBytes(text)

            ' 暗号化する
            Using encrypto As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor()
                Dim dest As Byte() = encrypto.TransformFinalBlock(src, 0, src.Length)

                ' バイト型配列からBase64形式の文字列に変換
                Return System.Convert.ToBase64String(dest)
            End Using
        Catch ex As Exception
            Return "7PaBJvddd2h7LtKCEE8GCQ=="
        End Try
    End Function

    ''' <summary>
    ''' This decrypts a Base64 string from Encrypt. Bad Base64, wrong padding or a wrong key all end
    ''' in the Catch, which returns "0".
    ''' </summary>
    Friend Function Decrypt(ByVal text As String) As String
        Try
            Dim aes As New System.Security.Cryptography.AesCryptoServiceProvider()
            aes.BlockSize = 128
            aes.KeySize = 128
            aes.IV = System.Text.Encoding.UTF8.GetBytes(AES_IV)
            aes.Key = System.Text.Encoding.UTF8.GetBytes(AES_KEY)
            aes.Mode = System.Security.Cryptography.CipherMode.CBC
            aes.Padding = System.Security.Cryptography.PaddingMode.PKCS7

            ' Base64形式の文字列からバイト型配列に変換
            Dim src As Byte() = System.Convert.FromBase64String(text)

            ' 復号処理
            Using decrypto As System.Security.Cryptography.ICryptoTransform = aes.CreateDecryptor()
                Dim dest As Byte() = decrypto.TransformFinalBlock(src, 0, src.Length)

                ' The decrypted bytes are read back as UTF-16 to match the encoding Encrypt used.
                Return System.Text.Encoding.Unicode.GetString(dest)
            End Using
        Catch ex As Exception
            Return "0"
        End Try
    End Function

    '-----------------------------------------------------------------------
    Public Sub InitializeSequence()

        ' The menus become usable only once the license has passed and this sequence starts.
        Me.tsmiFile.Enabled = True
        Me.tsmiOption.Enabled = True
        Me.tsmiHelp.Enabled = True
        Me.tsmiAbout.Enabled = True
        Me.tsmiWindow.Enabled = True

        ' The transport and logging settings are read here, after the license check, and Reconnect
        ' reuses them unchanged.
        cpConfig.intInterface = My.Settings.UseIF
        cpConfig.strComName = My.Settings.ComName
        cpConfig.intComRateIndex = My.Settings.ComRate
        cpConfig.intComParity = My.Settings.ComParity
        cpConfig.strHostIp = My.Settings.HostIp
        cpConfig.intHostPort = My.Settings.HostPort
        cpConfig.strFilePath = My.Settings.FilePath
        cpConfig.blnFileSave = My.Settings.FileSave
        cpConfig.intSampSec = My.Settings.SampSec

        ' An empty port name falls back to COM1, so SerialPort.PortName always receives a value.
        If (cpConfig.strComName = "") Then cpConfig.strComName = "COM1"

        ' ToolStripStatusLabel1_change reads these soft limits when it builds the status range.
        SWLimit.blnSoftVoltLim = CBool(My.Settings.Item("chkSoftVoltLim"))
        SWLimit.dblSoftVoltMAX = CDbl(My.Settings.Item("SoftVoltMAX"))
        SWLimit.dblSoftVoltmin = CDbl(My.Settings.Item("SoftVoltmin"))
        SWLimit.blnSoftCurrLim = CBool(My.Settings.Item("chkSoftCurrLim"))
        SWLimit.dblSoftCurrMAX = CDbl(My.Settings.Item("SoftCurrMAX"))
        SWLimit.dblSoftCurrmin = CDbl(My.Settings.Item("SoftCurrmin"))

        ' For example, a stored index of 2 gives 38400 baud, and an index outside 0 to 2, such as
        ' 5, gives 9600.
        Select Case (cpConfig.intComRateIndex)
            Case COM_RATE2400
                cpConfig.intComRate = 2400
            Case COM_RATE9600
                cpConfig.intComRate = 9600
            Case COM_RATE38400
                cpConfig.intComRate = 38400
            Case Else
                cpConfig.intComRate = 9600
        End Select

        'フォルダー存在チェック
        If (IO.Directory.Exists(cpConfig.strFilePath) = False) Then
            ' If the stored log folder is missing, the Documents folder is used instead. MeasFile
            ' and the file dialogs then start from a folder that exists at this point.
            cpConfig.strFilePath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If

        'Initialize Interface
        Select Case (cpConfig.intInterface)
            ' Only one transport is opened. A TCP connect completes asynchronously, so the link
            ' may still be pending when the threads below start.
            Case IF_RS232C
                SerialPort_Initialize(cpConfig.strComName, cpConfig.intComRate, cpConfig.intComParity)
            Case IF_TCPIP
                TcpClient_Initialize(cpConfig.strHostIp, cpConfig.intHostPort)
        End Select


        ' InitPsParam gives address 1 wide default limits before frmControl is initialized with
        ' it. The model's real limits arrive later through GetTypeParam.
        InitPsParam()

        frmControl.frmControlInitialize(pspPS(intDevAddr))

        'Start Thread
        thCtrlMan.Priority = Threading.ThreadPriority.AboveNormal
        thCtrlMan.Name = "thCtrlMan"
        thCtrlMan.Start()

        thDataSend.Priority = Threading.ThreadPriority.Highest
        thDataSend.Name = "thDataSend"
        thDataSend.Start()

        thInitSeq.Name = "thInitSeq"
        thInitSeq.Start()

        thMeasFile.Name = "thMeasFile"
        thMeasFile.Start()

        'Start Timer
        Me.Timer.Enabled = True

        'ManagerVarInit
        tmManage.lngMeas = 0
        ' The Timer enabled above drives the reply timeouts; without it lngTmo never counts down
        ' and DataSend waits until a reply arrives. The resets below start logging, program
        ' control and stop events from a clean state.
        mfLogData.blnInitDone = False

        pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

        ' The elapsed-time stopwatch is created here because CheckStopEvent and Timer_Tick call
        ' its methods on every tick.
        seStopEvent.blnStopEvent_Ena = False
        seStopEvent.blnVoltLower_Ena = False
        seStopEvent.blnVoltUpper_Ena = False
        seStopEvent.blnVoltLower_Act = False
        seStopEvent.swElapsedTime = New Stopwatch


        'フォーム表示
        frmMonitor.MdiParent = Me
        frmMonitor.Show()

        frmControl.MdiParent = Me
        frmControl.Show()

        chkProgview.Checked = My.Settings.chkProgWindow
        If chkProgview.Checked = True Then
            frmControl.intProgEnd = -1
            frmProgView.MdiParent = Me
            frmProgView.Show()
        End If

        chkRealview.Checked = My.Settings.chkRealWindow
        If chkRealview.Checked = True Then
            frmRealTimeViewer.MdiParent = Me
            frmRealTimeViewer.Show()
        End If

    End Sub

    ''' <summary>
    ''' This sets the title to the application name plus the text after the last backslash, so
    ''' "C:\data\run.csv" gives "run.csv". A string with no backslash, or one only at index 0, shows
    ''' "( )". tsmiNew passes " \(新規作成)", whose backslash at index 1 keeps "(新規作成)".
    ''' </summary>
    Private Sub FormRename(ByVal str As String)
        Dim intPosition As Integer

        intPosition = str.LastIndexOf("\")

        If 0 < intPosition Then
            Me.Text = APP_NAME & str.Remove(0, (intPosition + 1))
        Else
            Me.Text = APP_NAME & "( )"
        End If
    End Sub

    ''' <summary>
    ''' This rebuilds the part of the status label after the device name. It first cuts any earlier
    ''' range at the "/", then appends the rated voltage and current ranges in each quantity's
    ''' digits, plus any enabled soft limit in three decimals. For example, with 2 digits, "X
    ''' (アドレス:1)" becomes "X (アドレス:1) / 0.00～61.42V, 0.00～14.33A". Offline, the label is left as it
    ''' is.
    ''' </summary>
    Public Sub ToolStripStatusLabel1_change()
        If intAppStat <> AppStateNum.APP_OFFLINE Then

            If ToolStripStatusLabel1.Text.Contains("/") Then
                ' Subtracting 1 from the "/" position also drops the space before it, so repeated
                ' calls do not pile up spaces or ranges.
                ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text.Substring(0, (ToolStripStatusLabel1.Text.IndexOf("/")) - 1)
            End If

            ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & " / " & pspPS(intDevAddr).dblVolt_min.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString) & "～" & pspPS(intDevAddr).dblVolt_MAX.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString) & "V"

            If SWLimit.blnSoftVoltLim Then
                ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & "(" & SWLimit.dblSoftVoltmin.ToString("F3") & "～" & SWLimit.dblSoftVoltMAX.ToString("F3") & "V), "
            Else
                ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & ", "
            End If

            ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & pspPS(intDevAddr).dblCurr_min.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString) & "～" & pspPS(intDevAddr).dblCurr_MAX.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString) & "A"

            If SWLimit.blnSoftCurrLim Then
                ToolStripStatusLabel1.Text = ToolStripStatusLabel1.Text & "(" & SWLimit.dblSoftCurrmin.ToString("F3") & "～" & SWLimit.dblSoftCurrMAX.ToString("F3") & "A)"
            End If

        End If
    End Sub

    Public Sub FWUpdate_Enabled_True()
    End Sub

    'Form Closing function
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' If the window closes while still in APP_INIT with a stored key, the close is cancelled.
        ' With an empty key it goes ahead.
        If intAppStat = AppStateNum.APP_INIT And cpConfig.strLicenseKey <> "" Then
            e.Cancel = True
        End If

        ' OK is the only button here, so this test is always true and a running program always
        ' cancels the close.
        If AppStateNum.APP_PROGRAM_RUN = Me.intAppStat Then
            If MessageBox.Show("現在、アプリケーションが『プログラム制御中』です。" & vbCrLf & "『プログラム制御中』はアプリケーションを終了できません。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
                e.Cancel = True
            End If
        Else
            ' intOutputOld is the output state Timer_Tick last handled. Any answer other than Yes
            ' keeps the window open.
            If pspPS(intDevAddr).intOutputOld = OUT_ON Then
                If MessageBox.Show("現在、電源装置が『OUT ON』です。" & vbCrLf & "『OUT ON』継続で、終了しますか？", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> Windows.Forms.DialogResult.Yes Then
                    e.Cancel = True
                End If
            End If

            ' These settings are written on every close attempt outside a program run, including
            ' one that the Yes/No prompt above cancelled.
            My.Settings.Item("VoltStep") = dblVoltStep
            My.Settings.Item("CurrStep") = dblCurrStep

            My.Settings.Item("chkProgStop") = frmControl.chkProgStop.Checked
            My.Settings.Item("chkGrobalOutp") = frmControl.CheckBox1.Checked

            My.Settings.Item("chkProgWindow") = Me.chkProgview.Checked
            My.Settings.Item("chkRealWindow") = Me.chkRealview.Checked

            ' A minimized window's Location is not its normal position, so no location is stored
            ' for it.
            If frmControl.WindowState <> FormWindowState.Minimized Then
                My.Settings.Item("frmControlLocation") = frmControl.Location
            End If
            If frmMonitor.WindowState <> FormWindowState.Minimized Then
                My.Settings.Item("frmMonitorLocation") = frmMonitor.Location
            End If
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Shutdown sets APP_OFFLINE first so every worker loop sees it, then closes the link. Before
    ''' joining each blocked thread it releases the event that thread waits on: receiveDone for
    ''' DataSend and fileReady for MeasFile. ControlManager leaves on its next 10 ms pass.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If AppStateNum.APP_OFFLINE <> Me.intAppStat Then
            Me.intAppStat = AppStateNum.APP_OFFLINE

            ' Errors from closing are ignored so the joins below still run.
            Try
                Select Case cpConfig.intInterface
                    Case IF_RS232C
                        SerialPort.Close()
                    Case IF_TCPIP
                        sockClient.Close()
                End Select
            Catch ex As Exception
            End Try
        End If

        '予めイベントを発生させておく
        receiveDone.Set()

        ' Only started threads are joined; calling Join on an unstarted Thread throws
        ' ThreadStateException.
        If (Not (thDataSend.ThreadState = Threading.ThreadState.Unstarted)) Then
            thDataSend.Join()
        End If
        If (Not (thInitSeq.ThreadState = Threading.ThreadState.Unstarted)) Then
            thInitSeq.Join()
        End If

        fileReady.Set()
        If (Not (thMeasFile.ThreadState = Threading.ThreadState.Unstarted)) Then
            thMeasFile.Join()
        End If

        If (Not (thCtrlMan.ThreadState = Threading.ThreadState.Unstarted)) Then
            thCtrlMan.Join()
        End If

        ' thReconnect may still be waiting up to 10 s on respReconnect or joining other threads. A
        ' stopped one is joined and any other is aborted.
        If (Not (thReconnect.ThreadState = Threading.ThreadState.Unstarted)) Then
            If thReconnect.ThreadState = Threading.ThreadState.Stopped Then
                thReconnect.Join()
            Else
                thReconnect.Abort()
            End If
        End If

    End Sub
    '-----------------------------------------------------------------------
    Public Sub InitPsParam()
        ' This resets address 1 and makes it the current address. The 3-digit formats and 9999.999
        ' maxima are wide defaults that GetTypeParam replaces once the model is known.
        intDevAddr = 1
        pspPS(intDevAddr).dblVolt = 0
        pspPS(intDevAddr).dblCurr = 0
        pspPS(intDevAddr).dblOvp = 0
        pspPS(intDevAddr).dblOcp = 0
        pspPS(intDevAddr).dblDeltaR = 0
        pspPS(intDevAddr).intOutput = OUT_OFF
        pspPS(intDevAddr).intOutputOld = OUT_OFF
        pspPS(intDevAddr).intOutMode = 0

        pspPS(intDevAddr).intVolt_Digit = 3
        pspPS(intDevAddr).intCurr_Digit = 3
        pspPS(intDevAddr).intOvp_Digit = 3
        pspPS(intDevAddr).intOcp_Digit = 3
        pspPS(intDevAddr).intDeltaR_Digit = 3

        pspPS(intDevAddr).dblVolt_MAX = 9999.999
        pspPS(intDevAddr).dblCurr_MAX = 9999.999
        pspPS(intDevAddr).dblOvp_MAX = 9999.999
        pspPS(intDevAddr).dblOcp_MAX = 9999.999
        pspPS(intDevAddr).dblDeltaR_MAX = 9999.999
        pspPS(intDevAddr).dblVoltSlew_MAX = 9999.999
        pspPS(intDevAddr).dblCurrSlew_MAX = 9999.999


        pspPS(intDevAddr).dblVolt_min = 0
        pspPS(intDevAddr).dblCurr_min = 0
        pspPS(intDevAddr).dblOvp_min = 0
        pspPS(intDevAddr).dblOcp_min = 0
        pspPS(intDevAddr).dblDeltaR_min = 0
        pspPS(intDevAddr).dblVoltSlew_min = 0
        pspPS(intDevAddr).dblCurrSlew_min = 0

        pspPS(intDevAddr).intPara = 1
        pspPS(intDevAddr).strName = "NON"
        pspPS(intDevAddr).blnDeltaR_Ena = False
        pspPS(intDevAddr).blnSlew_Ena = False
        ' Clearing blnAckOff makes WAIT_ACK commands wait for a reply again until InitialSequence
        ' sets it.
        blnAckOff = False
    End Sub

    '------------------------------------------------------
    Public Sub SetPsParam(obj As PowerSupplyProperty)
        ' PowerSupplyProperty is a structure, so this line stores a copy; changes the caller makes
        ' to obj afterwards do not reach pspPS.
        pspPS(intDevAddr) = obj
    End Sub
    '------------------------------------------------------
    Public Sub GetPsParam(ByRef obj As PowerSupplyProperty)
        ' The caller receives a copy. Its edits take effect only when it passes the structure back
        ' through SetPsParam.
        obj = pspPS(intDevAddr)
    End Sub
    '------------------------------------------------------
    Public Sub SetConfig(obj As ConfigParam)
        ' The transport fields are read when a link is opened, so a new port or host takes effect
        ' on the next Reconnect.
        cpConfig = obj
    End Sub
    '------------------------------------------------------
    Public Sub GetConfig(ByRef obj As ConfigParam)
        obj = cpConfig
    End Sub
    '-----------------------------------------------------------------------
    Public Sub SetStopEvent(obj As StopEvent)
        ' Only the thresholds and their enable flags are copied. blnStopEvent_Ena,
        ' blnVoltLower_Act, dtStartTime and the stopwatch keep their current values, so the arming
        ' and timing state survive a settings change.
        seStopEvent.blnVoltUpper_Ena = obj.blnVoltUpper_Ena
        seStopEvent.dblVoltUpper = obj.dblVoltUpper
        seStopEvent.blnVoltLower_Ena = obj.blnVoltLower_Ena
        seStopEvent.dblVoltLower = obj.dblVoltLower
        seStopEvent.blnCurrUpper_Ena = obj.blnCurrUpper_Ena
        seStopEvent.dblCurrUpper = obj.dblCurrUpper
        seStopEvent.blnElapsedTime_Ena = obj.blnElapsedTime_Ena
        seStopEvent.tsElapsedTime = obj.tsElapsedTime
        seStopEvent.lngElapsedTime = obj.lngElapsedTime
    End Sub
    '-----------------------------------------------------------------------
    Public Sub GetStopEvent(ByRef obj As StopEvent)
        ' The whole structure is copied. Stopwatch is a class, so the copy's swElapsedTime is the
        ' same running instance.
        obj = seStopEvent
    End Sub

    Public Sub MonitorRenewal()
        frmMonitor.MonitorRenewal(intAppStat, pspPS(intDevAddr), pmPrgManage, seStopEvent.swElapsedTime)
    End Sub

    Public Function GetAppStat() As AppStateNum
        Return intAppStat
    End Function

    '-----------------------------------------------------------------------
    'シリアルポート初期化
    '-----------------------------------------------------------------------
    Private Sub SerialPort_Initialize(ByVal portname As String, ByVal rate As Integer, ByVal pari As Integer)
        ' Data bits, stop bits and handshake are fixed. Only the port name, rate and parity come
        ' from the configuration.
        SerialPort.PortName = portname
        SerialPort.BaudRate = rate
        SerialPort.Parity = CType(pari, IO.Ports.Parity)
        SerialPort.DataBits = 8
        SerialPort.StopBits = IO.Ports.StopBits.One
        SerialPort.Handshake = IO.Ports.Handshake.None
        SerialPort.RtsEnable = Me.Enabled
        ' A threshold of 1 raises DataReceived as soon as any byte arrives, so replies are passed
        ' on without waiting for a fill level.
        SerialPort.ReceivedBytesThreshold = 1
        SerialPort.ReadBufferSize = 1024

        Try
            SerialPort.Open()
            ToolStripStatusLabel1.Text = "(接続処理...)"
        Catch ex As Exception
            MessageBox.Show(ex.Message & " " & portname & "のオープンに失敗しました", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' ToolStripStatusLabel1_Click looks for this "(未接続)" text to offer a Reconnect.
            ToolStripStatusLabel1.Text = "(未接続)"
        End Try
    End Sub

    ''' <summary>
    ''' This handler runs on a SerialPort worker thread, so it hands each reply to DataAnalyze
    ''' through BeginInvoke. The replies are then handled on the UI thread in the order they were
    ''' posted. A vbNullChar result from SetData means there is nothing to post.
    ''' </summary>
    Private Sub SerialPort_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort.DataReceived
        Try
            Dim func As New DataAnalyzeDelegate(AddressOf DataAnalyze)
            Dim intCount As Integer = 0
            Dim str As String = sbRcvData.SetData(SerialPort.ReadExisting)

            'ヌルを返したときはなにもしない
            If str = vbNullChar Then Return

            ' While the builder still holds text, each SetData("") call yields the next piece.
            ' Posting stops at vbNullChar or a bare line ending, or after 11 posts (intCount 0 to
            ' 10) in one event, and the rest waits for the next event.
            If 0 < (sbRcvData.Length) Then
                Do
                    BeginInvoke(func, str)
                    If 10 <= intCount Then Exit Do

                    str = sbRcvData.SetData("")
                    If (str = vbNullChar) OrElse (str = vbLf) OrElse (str = vbCr) OrElse (str = vbCrLf) Then Exit Do
                    intCount = (intCount + 1)
                Loop
            Else
                '分割対策処理
                BeginInvoke(func, str)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " SerialPort_DataReceived", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' IPAddress.Parse accepts only a literal address, so a host name or malformed text throws and
    ''' is reported here. BeginConnect returns at once, and ConnectCallback starts receiving later.
    ''' </summary>
    Private Sub TcpClient_Initialize(ByVal host As String, ByVal port As Integer)
        Try
            epHost = New System.Net.IPEndPoint(System.Net.IPAddress.Parse(host), port)
            sockClient = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, _
                                                      System.Net.Sockets.SocketType.Stream, _
                                                      System.Net.Sockets.ProtocolType.Tcp)
            sockClient.BeginConnect(epHost, AddressOf ConnectCallback, sockClient)
            ToolStripStatusLabel1.Text = "(接続処理...)"
        Catch ex As Exception
            MessageBox.Show(ex.Message & " TcpClient_Initialize", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The receive chain starts only if the socket connected. After a failed connect no receive
    ''' begins, and the status label keeps "(接続処理...)".
    ''' </summary>
    Private Sub ConnectCallback(ByVal ar As System.IAsyncResult)
        If (sockClient.Connected) Then
            sockClient.BeginReceive(soClientRcv.bytBuff, 0, StateObject.buffsize, System.Net.Sockets.SocketFlags.None, AddressOf ReceiveCallback, sockClient)
        End If
    End Sub

    ''' <summary>
    ''' Each call handles one chunk and then begins the next receive into the same buffer, so at
    ''' most one receive is outstanding at a time.
    ''' </summary>
    Private Sub ReceiveCallback(ByVal ar As System.IAsyncResult)
        Try
            ' Once the socket is closed, EndReceive throws. The empty Catch ends the chain of
            ' receives. The receive is ended on the socket it was begun on (its state), not on a
            ' newer sockClient that Reconnect put in its place.
            Dim intRcvNum As Integer = CType(ar.AsyncState, System.Net.Sockets.Socket).EndReceive(ar)
            ' A peer that closed the link reads 0 bytes: the chain of receives ends there too.
            If intRcvNum = 0 Then Return
            Dim func As New DataAnalyzeDelegate(AddressOf DataAnalyze)
            Dim intCount As Integer = 0
            ' ASCII decoding turns every byte above 127 into '?'.
            Dim str As String = sbRcvData.SetData(System.Text.Encoding.ASCII.GetString(soClientRcv.bytBuff, 0, intRcvNum))

            'ヌルを返したときはなにもしない
            If str = vbNullChar Then
                sockClient.BeginReceive(soClientRcv.bytBuff, 0, StateObject.buffsize, System.Net.Sockets.SocketFlags.None, AddressOf ReceiveCallback, sockClient)
                Return
            End If

            If (0 < (sbRcvData.Length)) Then
                Do
                    BeginInvoke(func, str)
                    If 10 <= intCount Then Exit Do

                    str = sbRcvData.SetData("")
                    If (str = vbNullChar) OrElse (str = vbLf) OrElse (str = vbCr) OrElse (str = vbCrLf) Then Exit Do
                    intCount = (intCount + 1)
                Loop
                soClientRcv.sb.Length = 0
                sockClient.BeginReceive(soClientRcv.bytBuff, 0, StateObject.buffsize, System.Net.Sockets.SocketFlags.None, AddressOf ReceiveCallback, sockClient)
            Else
                '分割対策処理
                soClientRcv.sb.Length = 0
                sockClient.BeginReceive(soClientRcv.bytBuff, 0, StateObject.buffsize, System.Net.Sockets.SocketFlags.None, AddressOf ReceiveCallback, sockClient)
                BeginInvoke(func, str)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reply handler, on the UI thread. ssnStat tells which request the line answers. Every reply
    ''' disarms the timeout and releases DataSend for the next entry.
    ''' </summary>
    Private Sub DataAnalyze(ByVal str As String)
        ' Replies are comma-separated. Val reads a field's leading number and returns 0 for text
        ' it cannot read, so a malformed field becomes 0 rather than an error.
        Dim strData() As String = str.Split(","c)

        Try
            Select Case ssnStat
                ' The whole identity line becomes the model name and the status label text.
                ' Setting respDevice lets InitialSequence continue.
                Case SendStateNum.REQ_IDN
                    '機種名
                    pspPS(intDevAddr).strName = str
                    ToolStripStatusLabel1.Text = str & " (アドレス:" & intDevAddr.ToString & ")"
                    respDevice.Set()

                ' The TK17 reply, "L" or "H", is kept in strDevice_Info. GetTypeParam uses it to
                ' choose between the two ratings of the 100 model.
                Case SendStateNum.REQ_TK17
                    '定格 L / H
                    strDevice_Info = str
                    GetTypeParam(pspPS(intDevAddr))

                ' The TK0 reply has the form "volt,curr". A reply with only one field throws at
                ' strData(1); the empty Catch skips the rest of this case, and the two lines after
                ' the Try still release DataSend.
                Case SendStateNum.REQ_VOLT
                    '設定電圧,設定電流
                    pspPS(intDevAddr).dblVolt = Val(strData(0))
                    pspPS(intDevAddr).dblCurr = Val(strData(1))

                ' TK9 is the last of the startup queries, so the control form is initialized here,
                ' once the OVP and OCP values are known.
                Case SendStateNum.REQ_TK9
                    'OVP,OCP
                    pspPS(intDevAddr).dblOvp = Val(strData(0))
                    pspPS(intDevAddr).dblOcp = Val(strData(1))
                    frmControl.frmControlInitialize(pspPS(intDevAddr))

                ' Power is derived as voltage times current; for example, 12.5 and 2 give 25.
                Case SendStateNum.REQ_MEAS_VOLT
                    '測定電圧,測定電流
                    pspPS(intDevAddr).dblMeasVolt = Val(strData(0))
                    pspPS(intDevAddr).dblMeasCurr = Val(strData(1))
                    pspPS(intDevAddr).dblMeasPow = pspPS(intDevAddr).dblMeasVolt * pspPS(intDevAddr).dblMeasCurr
                    MonitorRenewal()

                ' The whole reply is parsed as one number. For example, 26 is &H10 + &H8 + &H2 and
                ' gives "OVP OCP OHP ", while 24 gives "OVP OCP ". The CV and CC bits are not
                ' listed here; MeasFile reads them.
                Case SendStateNum.REQ_MEAS_STAT
                    '測定状態
                    pspPS(intDevAddr).lngStatus = CLng(Val(str))
                    sbPsStatus.Clear()
                    If 0 < (pspPS(intDevAddr).lngStatus And STAT_OVP_ALM) Then sbPsStatus.Append("OVP ")
                    If 0 < (pspPS(intDevAddr).lngStatus And STAT_OCP_ALM) Then sbPsStatus.Append("OCP ")
                    If 0 < (pspPS(intDevAddr).lngStatus And STAT_OHP_ALM) Then sbPsStatus.Append("OHP ")
                    MonitorRenewal()

                ' Replies to commands typed in the free command window go back to that window as
                ' they are.
                Case SendStateNum.REQ_FREE
                    frmFreeCmd.DataReceive(str)
            End Select
        Catch ex As Exception
        End Try

        ' lngTmo is cleared before receiveDone is set, so once DataSend moves on, Timer_Tick
        ' cannot count this request down to a timeout.
        tmManage.lngTmo = 0
        receiveDone.Set()
    End Sub

    Private Sub SendCallback(ByVal ar As System.IAsyncResult)
        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message & " SendCallback", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '-----------------------------------------------------------------------
    Public Sub EnqueSend(ByVal data As String, ByVal id As SendStateNum)
        ' SendReq is a structure, so the queue holds its own copy. ConcurrentQueue lets the UI,
        ' ControlManager and InitialSequence enqueue while DataSend dequeues, and commands leave
        ' in the order they were queued.
        Dim req As SendReq

        req.Cmd = data
        req.State = id
        qSend.Enqueue(req)
    End Sub

    ''' <summary>
    ''' This logging thread sleeps on fileReady, and each Set from ControlManager makes it write one
    ''' row from mfLogData. It returns when it wakes in APP_OFFLINE. The inner Catch swallows any
    ''' other exception and the outer loop waits again, so a failed write loses only that row.
    ''' </summary>
    Private Sub MeasFile()
        Dim fileAttribute As IO.FileAttributes = Nothing
        Dim strComma As String = ","
        Dim strTitle As String
        Dim swFileWriter As IO.StreamWriter = Nothing
        Dim blnNewFile As Boolean = True
        Dim ElapsedTime As TimeSpan
        Dim sbFileName As New Text.StringBuilder(1024)
        Dim sbFilePath As New Text.StringBuilder(1024)
        Dim sbData As New Text.StringBuilder(1024)
        Dim sbMode As New Text.StringBuilder(32)

        ' Both names now point to the strfilepath builder, so the Clear and Append calls below
        ' also update the field.
        sbFilePath = strfilepath

        ' The header's column order matches the fields appended to sbData below: time, elapsed
        ' time, address, voltage, current, power, mode and alarms.
        strTitle = "時刻,経過時間,アドレス,計測電圧,計測電流,計測電力,CVCC,状態,"

        Try
            Do
                Try
                    Do
                        ' Resetting just before WaitOne means only a Set made after this point
                        ' wakes the thread.
                        fileReady.Reset()
                        fileReady.WaitOne()

                        If intAppStat = AppStateNum.APP_OFFLINE Then
                            Return
                        End If

                        ' A count of 0 means ControlManager has just started logging, so a new
                        ' file is opened. Counts run from 1 to 65000; the 65001st sample sets the
                        ' count back to 1 and raises intFileIndex, for example from 1 to 2. After
                        ' 9999 the index returns to 1 with a new start time.
                        If 0 = mfLogData.lngCount Then
                            blnNewFile = True
                        End If

                        If mfLogData.lngCount < MEAS_COUNT_MAX Then
                            mfLogData.lngCount = mfLogData.lngCount + 1
                        Else
                            blnNewFile = True
                            mfLogData.lngCount = 1
                            '65000までカウントしたら、インデックスをカウント
                            If mfLogData.intFileIndex < 9999 Then
                                mfLogData.intFileIndex = mfLogData.intFileIndex + 1
                            Else
                                '9999までカウントしたら、インデックスを1にする。
                                mfLogData.intFileIndex = 1
                                mfLogData.dtStartDate = DateTime.Now
                            End If
                        End If

                        ' The new name is the start time in yyyyMMdd_HHmmss_ form, the index in
                        ' four digits, and ".csv"; index 2 ends in "_0002.csv". The previous
                        ' file's read-only flag is cleared first.
                        If blnNewFile Then
                            If IO.File.Exists(sbFilePath.ToString) Then
                                fileAttribute = IO.File.GetAttributes(sbFilePath.ToString)
                                fileAttribute = fileAttribute And (Not IO.FileAttributes.ReadOnly)
                                IO.File.SetAttributes(sbFilePath.ToString, fileAttribute)
                            End If

                            sbFileName.Clear()
                            sbFileName.Append(mfLogData.dtStartDate.ToString("yyyyMMdd_HHmmss_"))
                            sbFileName.Append(mfLogData.intFileIndex.ToString("0000"))
                            sbFileName.Append(".csv")

                            sbFilePath.Clear()
                            sbFilePath.Append(cpConfig.strFilePath)
                            sbFilePath.Append("\")
                            sbFilePath.Append(sbFileName.ToString)
                            strfilepath = sbFilePath
                        End If

                        sbMode.Clear()

                        ' Mode column: the CV bit gives "CV", the CC bit gives "CC", both give
                        ' "CVCC", and neither gives "--".
                        If 0 < (mfLogData.lngStatus And STAT_CV_STS) Then
                            sbMode.Append("CV")
                        End If
                        If 0 < (mfLogData.lngStatus And STAT_CC_STS) Then
                            sbMode.Append("CC")
                        End If
                        If sbMode.Length = 0 Then
                            sbMode.Append("--")
                        End If

                        ' Elapsed time is measured from dtStartDate, and the hours field includes
                        ' whole days. For example, 1 day, 2 h, 5 min and 7 s is written as
                        ' "26:05:07".
                        ElapsedTime = mfLogData.dtSamplingDate.Subtract(mfLogData.dtStartDate)

                        sbData.Clear()
                        sbData.Append(mfLogData.dtSamplingDate.ToString("yyyy/MM/dd HH:mm:ss"))
                        sbData.Append(strComma)
                        sbData.Append(((ElapsedTime.Hours) + (ElapsedTime.Days) * 24).ToString)
                        sbData.Append(":")
                        sbData.Append(ElapsedTime.Minutes.ToString("00"))
                        sbData.Append(":")
                        sbData.Append(ElapsedTime.Seconds.ToString("00"))
                        sbData.Append(strComma)
                        sbData.Append(intDevAddr)
                        sbData.Append(strComma)
                        sbData.Append(mfLogData.dblMeasVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString))
                        sbData.Append(strComma)
                        sbData.Append(mfLogData.dblMeasCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString))
                        sbData.Append(strComma)
                        ' Power is formatted with the voltage digit count.
                        sbData.Append(mfLogData.dblMeasPow.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString))
                        sbData.Append(strComma)
                        sbData.Append(sbMode.ToString)
                        sbData.Append(strComma)
                        sbData.Append(sbPsStatus.ToString)

                        ' The read-only flag is cleared before appending and set again after the
                        ' writer closes, so between samples the file stays read-only.
                        If IO.File.Exists(sbFilePath.ToString) Then
                            fileAttribute = IO.File.GetAttributes(sbFilePath.ToString)
                            fileAttribute = fileAttribute And (Not IO.FileAttributes.ReadOnly)
                            IO.File.SetAttributes(sbFilePath.ToString, fileAttribute)
                        End If

                        ' The file is opened for appending and closed again for each row, so it is
                        ' not held open between samples. The header is written only when a new
                        ' file is opened.
                        swFileWriter = New IO.StreamWriter(sbFilePath.ToString, True, System.Text.Encoding.UTF8)
                        If blnNewFile Then swFileWriter.WriteLine(strTitle)
                        swFileWriter.WriteLine(sbData.ToString)
                        swFileWriter.Close()
                        swFileWriter.Dispose()
                        fileAttribute = fileAttribute Or IO.FileAttributes.ReadOnly
                        IO.File.SetAttributes(sbFilePath.ToString, fileAttribute)
                        blnNewFile = False
                    Loop
                Catch ex As Exception
                End Try
            Loop
        Finally
            ' On exit, the last file is left writable.
            If IO.File.Exists(sbFilePath.ToString) Then
                fileAttribute = IO.File.GetAttributes(sbFilePath.ToString)
                fileAttribute = fileAttribute And (Not IO.FileAttributes.ReadOnly)
                IO.File.SetAttributes(sbFilePath.ToString, fileAttribute)
            End If
            If Not (swFileWriter Is Nothing) Then
                swFileWriter.Close()
            End If
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub SaveEditFile(ByVal filename As String)
        ' This writes the program file that OpenEditFile reads. The file holds a tab-separated
        ' header containing VER1 and the device name, then eight control-form values in a fixed
        ' order, then one tab-separated line per grid row. Any existing file is deleted first.
        Dim sr As System.IO.StreamWriter = Nothing
        Dim sbbuff As New System.Text.StringBuilder(1024)
        Dim index As Integer
        Dim demarca As String = vbTab

        Try
            If IO.File.Exists(filename) Then
                IO.File.Delete(filename)
            End If

            sr = New System.IO.StreamWriter(filename, True, System.Text.Encoding.UTF8)

            sbbuff.Clear()
            sbbuff.Append("プログラムデータファイル")
            sbbuff.Append(demarca)
            sbbuff.Append("VER1")
            sbbuff.Append(demarca)
            sbbuff.Append("SC2")
            sbbuff.Append(demarca)
            sbbuff.Append(pspPS(intDevAddr).strName)
            sr.WriteLine(sbbuff.ToString)

            sr.WriteLine(frmControl.txtOvp.Text)
            sr.WriteLine(frmControl.txtOcp.Text)

            sr.WriteLine(frmControl.txtPrgLoop.Text)
            sr.WriteLine(frmControl.cmbPrgMode.SelectedIndex.ToString)

            sr.WriteLine(frmControl.txtElapsedTime.Text)

            sr.WriteLine(frmControl.txtVoltUp.Text)
            sr.WriteLine(frmControl.txtVoltLo.Text)
            sr.WriteLine(frmControl.txtCurrUp.Text)

            ' Rows are written until the first one whose four cells are all empty, which produces
            ' just three tabs. Return leaves through Finally, which closes the writer. The first
            ' blank row therefore ends the file, and rows after it are not saved.
            For index = 0 To PRG_ROW_MAX
                sbbuff.Clear()

                sbbuff.Append(frmControl.DataGridCol0(index))
                sbbuff.Append(demarca)
                sbbuff.Append(frmControl.DataGridCol1(index))
                sbbuff.Append(demarca)
                sbbuff.Append(frmControl.DataGridCol2(index))
                sbbuff.Append(demarca)
                sbbuff.Append(frmControl.DataGridCol3(index))

                If sbbuff.ToString = (demarca & demarca & demarca) Then Return

                sr.WriteLine(sbbuff.ToString)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message & " SaveEditFile:Exception", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not (sr Is Nothing) Then
                sr.Close()
            End If
        End Try
    End Sub


    Public Shared Function SendMessage(ByVal hWnd As HandleRef, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' WM_SETREDRAW with wParam 0 stops the control from repainting during bulk edits. Each call
    ''' needs a matching EndControlUpdate.
    ''' </summary>
    Public Shared Sub BeginControlUpdate(ByVal control As Control)
        Dim cref As New HandleRef(control, control.Handle)
        SendMessage(cref, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' wParam 1 turns painting back on, and Invalidate forces one repaint so the edits made
    ''' meanwhile appear.
    ''' </summary>
    Public Shared Sub EndControlUpdate(ByVal control As Control)
        Dim cref As New HandleRef(control, control.Handle)
        SendMessage(cref, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
        control.Invalidate()
    End Sub


    ''' <summary>
    ''' This loads a SaveEditFile file into frmControl and returns False only when the header lacks
    ''' VER1. The header and the eight value lines are read in SaveEditFile's order. A file that
    ''' ends early keeps what was read, and the empty Catch swallows any exception, so a partly read
    ''' file still returns True.
    ''' </summary>
    Private Function OpenEditFile(ByVal filename As String) As Boolean
        Dim sr As System.IO.StreamReader = Nothing
        Dim start As Integer
        Dim separat As Integer
        Dim intLength As Integer
        Dim demarca As String = vbTab
        Dim ReadBuff As New System.Text.StringBuilder(1024)
        Dim sbCell As New System.Text.StringBuilder(1024)
        Dim index As Integer

        start = 0 '検索開始位置
        separat = 0

        ' Cell checking is turned off for the load and turned back on at both exits.
        frmControl.blnCheckCell = False

        ' Painting stops and the grid is cleared before any line is read.
        BeginControlUpdate(frmControl.DataGridView1)

        '初期化
        frmControl.ProgramEditNew()

        Try
            sr = New System.IO.StreamReader(filename, System.Text.Encoding.UTF8)

            ' Peek returns -1 at the end of the stream, and each such guard ends the load at that
            ' point.
            If 0 > sr.Peek() Then
                Exit Try
            End If

            ''' ヘッダー
            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)
            ' IndexOf returns -1 when VER1 is missing and 0 when the line starts with it. Both are
            ' rejected, so VER1 must follow other text, as the title and tab do in a saved file.
            If 0 >= ReadBuff.ToString.IndexOf("VER1") Then
                frmControl.blnCheckCell = True
                EndControlUpdate(frmControl.DataGridView1)
                Return False
            End If

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtOvp.Text = ReadBuff.ToString

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtOcp.Text = ReadBuff.ToString

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtPrgLoop.Text = ReadBuff.ToString

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            ' CInt throws on text that is not a number. The Catch then ends the load with the
            ' remaining lines unread.
            frmControl.cmbPrgMode.SelectedIndex = CInt(ReadBuff.ToString)

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtElapsedTime.Text = ReadBuff.ToString

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtVoltUp.Text = ReadBuff.ToString

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtVoltLo.Text = ReadBuff.ToString

            If 0 > sr.Peek() Then
                Exit Try
            End If

            ReadBuff.Clear()
            ReadBuff.Append(sr.ReadLine)

            frmControl.txtCurrUp.Text = ReadBuff.ToString


            ''' 参照データ
            For index = 0 To PRG_ROW_MAX
                If 0 > sr.Peek() Then
                    Exit Try
                End If

                ReadBuff.Clear()
                ReadBuff.Append(sr.ReadLine)

                ' Each line is split at tabs, and columns 0 to 2 go through CellDataCheck with
                ' intCol and intRow set first. For "1\t2\t3\tステップ", separat is 1, 3 and 5. A cell
                ' is skipped when its tab is missing; column 0 is also skipped when the line
                ' starts with a tab.
                start = 0
                separat = ReadBuff.ToString.IndexOf(demarca)

                If 0 < separat Then
                    frmControl.intCol = 0
                    frmControl.intRow = index
                    frmControl.CellDataCheck(ReadBuff.ToString.Substring(start, separat - start))
                End If

                start = separat + 1
                separat = ReadBuff.ToString.IndexOfAny(demarca.ToCharArray, start)

                If 0 < separat Then
                    frmControl.intCol = 1
                    frmControl.intRow = index
                    frmControl.CellDataCheck(ReadBuff.ToString.Substring(start, separat - start))
                End If

                start = separat + 1
                separat = ReadBuff.ToString.IndexOfAny(demarca.ToCharArray, start)

                If 0 < separat Then
                    frmControl.intCol = 2
                    frmControl.intRow = index
                    frmControl.CellDataCheck(ReadBuff.ToString.Substring(start, separat - start))
                End If

                start = separat + 1
                intLength = ReadBuff.ToString.Length

                ' Column 3 keeps only the three known keywords, found anywhere in the rest of the
                ' line, and any other text leaves the cell empty. An empty line leaves column 3 as
                ' it was.
                If 0 < intLength Then
                    sbCell.Clear()
                    sbCell.Append(ReadBuff.ToString.Substring(start, intLength - start))

                    If ((sbCell.ToString.IndexOf("ステップ")) >= 0) Then
                        frmControl.DataGridCol3(index) = "ステップ"
                    ElseIf ((sbCell.ToString.IndexOf("スイープ")) >= 0) Then
                        frmControl.DataGridCol3(index) = "スイープ"
                    ElseIf ((sbCell.ToString.IndexOf("OUT OFF")) >= 0) Then
                        frmControl.DataGridCol3(index) = "OUT OFF"
                    Else
                        frmControl.DataGridCol3(index) = Nothing
                    End If

                End If

            Next
        Catch ex As Exception
        Finally
            If Not (sr Is Nothing) Then
                sr.Close()
            End If
        End Try

        ' The text box check and the re-enabled cell checking run whether the read finished,
        ' stopped early or threw.
        frmControl.TextBoxDataCheck()
        frmControl.blnCheckCell = True


        EndControlUpdate(frmControl.DataGridView1)

        ' The program viewer is refreshed only while it is open. If Check_Prog leaves intProgEnd
        ' at -1, its plot is cleared.
        If frmProgView.Visible Then
            frmControl.Check_Prog()
            If frmControl.intProgEnd = -1 Then
                frmProgView.Clear_All_Plot()
                frmProgView.NothingProg()
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' DataAnalyze calls this with the TK17 reply already stored, so it runs on the UI thread. A
    ''' name containing the series marker gets a fixed name, digit counts and limits for the 210
    ''' model, or for the 100 model as chosen by strDevice_Info. A marked name matching neither
    ''' keeps the defaults, and an unmarked name ends the session.
    ''' </summary>
    Private Sub GetTypeParam(ByRef psp As PowerSupplyProperty)
        Dim blnPassCheck As Boolean = False

        If psp.strName.Contains("KX") Then

            If psp.strName.Contains("KX-210") Or psp.strName.Contains("KX-S-210") Then
                ' The fixed name keeps the "-S-" form when the reply contains it.
                If psp.strName.Contains("-S-") Then
                    psp.strName = "KX-S-210-L"
                Else
                    psp.strName = "KX-210L"
                End If
                psp.intVolt_Digit = 2
                psp.intCurr_Digit = 2
                psp.intOvp_Digit = 2
                psp.intOcp_Digit = 2

                ' These values replace InitPsParam's 9999.999 defaults and become the bounds that
                ' the control form and the status range use. With 2 digits, 61.42 is shown as
                ' "61.42".
                psp.dblVolt_MAX = 61.42
                psp.dblCurr_MAX = 14.33
                psp.dblOvp_min = 3
                psp.dblOcp_min = 0.7
                psp.dblOvp_MAX = 66
                psp.dblOcp_MAX = 15.4

                blnPassCheck = True
            ElseIf psp.strName.Contains("KX-100") Or psp.strName.Contains("KX-S-100") Then
                ' strDevice_Info must be exactly "L" or "H". Any other reply leaves this model's
                ' defaults in place.
                If strDevice_Info = "L" Then
                    If psp.strName.Contains("-S-") Then
                        psp.strName = "KX-S-100-L"
                    Else
                        psp.strName = "KX-100L"
                    End If
                    psp.intVolt_Digit = 2
                    psp.intCurr_Digit = 3
                    psp.intOvp_Digit = 2
                    psp.intOcp_Digit = 2

                    psp.dblVolt_MAX = 40.95
                    psp.dblCurr_MAX = 10.237
                    psp.dblOvp_min = 2
                    psp.dblOcp_min = 1
                    psp.dblOvp_MAX = 44
                    psp.dblOcp_MAX = 11

                    blnPassCheck = True
                ElseIf strDevice_Info = "H" Then
                    If psp.strName.Contains("-S-") Then
                        psp.strName = "KX-S-100-H"
                    Else
                        psp.strName = "KX-100H"
                    End If

                    psp.intVolt_Digit = 2
                    psp.intCurr_Digit = 3
                    psp.intOvp_Digit = 2
                    psp.intOcp_Digit = 3

                    psp.dblVolt_MAX = 163.8
                    psp.dblCurr_MAX = 2.559
                    psp.dblOvp_min = 2
                    psp.dblOcp_min = 0.2
                    psp.dblOvp_MAX = 176
                    psp.dblOcp_MAX = 2.75

                    blnPassCheck = True

                End If
            End If

            ' Every name carrying the marker gets minimums of 0, whichever model branch matched.
            psp.dblVolt_min = 0
            psp.dblCurr_min = 0
            psp.dblDeltaR_min = 0

            ' Address selection is enabled again and the status range rewritten only for a
            ' recognised series.
            frmControl.cmbAddr.Enabled = True
            ToolStripStatusLabel1_change()
        Else
            ' blnPassCheck is set only inside the branch above, so this block runs for every
            ' unmarked name. The state goes offline, the link closes, and receiveDone releases
            ' DataSend; then the three threads are joined before the message is shown.
            If Not blnPassCheck Then
                intAppStat = AppStateNum.APP_OFFLINE

                Select Case cpConfig.intInterface
                    Case IF_RS232C
                        If SerialPort.IsOpen Then SerialPort.Close()
                    Case IF_TCPIP
                        Try
                            sockClient.Close()
                        Catch ex As Exception
                        End Try
                End Select

                receiveDone.Set()
                thDataSend.Join()
                thCtrlMan.Join()
                thInitSeq.Join()

                MessageBox.Show("本ソフトウェアはKXシリーズ専用です。" & vbCrLf & "現在接続中の電源装置ではご使用になれません。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        End If
    End Sub

    Private Sub DataSend()
        ' This sender thread takes one SendReq at a time, adds CR LF and writes it. Unless the
        ' entry needs no reply, it waits for DataAnalyze or a timeout before taking the next one,
        ' so replies always match their requests. An empty queue is checked every 10 ms. It
        ' returns on APP_OFFLINE, on a RECONNECT entry, or when the last retry times out.
        Dim req As SendReq = Nothing
        Dim LocalStr As String
        Dim strBackup As String = ""

        Try
            Do
                If AppStateNum.APP_OFFLINE = Me.intAppStat Then
                    Return
                End If

                If 0 < Me.qSend.Count Then
                    '送信キュー解析
                    Me.qSend.TryDequeue(req)
                    'CR,LF 付加
                    LocalStr = req.Cmd & vbCrLf
                    '状態格納
                    Me.ssnStat = req.State

                    ' Reconnect enqueues RECONNECT as a marker. DataSend signals respReconnect and
                    ' exits so Reconnect can join it and reopen the link.
                    If (Me.ssnStat = SendStateNum.RECONNECT) Then
                        respReconnect.Set()
                        Return
                    ElseIf (Me.ssnStat = SendStateNum.WAIT_ACK_ADDR) Then
                        ' The address wait allows one retry fewer than other requests.
                        Me.intRetry = SEND_RETRY_MAX_ADDR
                    Else
                        Me.intRetry = SEND_RETRY_MAX
                    End If

                    Do
                        ' Reset before the send: a reply handled before the wait below still ends it.
                        receiveDone.Reset()
                        ' FormClosed sets OFFLINE before its Set, so a Set this Reset erased is seen here.
                        If AppStateNum.APP_OFFLINE = Me.intAppStat Then Return
                        '送信
                        Select Case cpConfig.intInterface
                            Case IF_RS232C
                                Try
                                    If SerialPort.IsOpen Then
                                        SerialPort.Write(LocalStr)
                                    End If
                                Catch ex As Exception
                                End Try
                            Case IF_TCPIP
                                Try
                                    ' LocalStr.Length serves as the byte count. ASCII gives one
                                    ' byte per character, so the count matches the encoded array.
                                    sockClient.BeginSend(System.Text.Encoding.ASCII.GetBytes(LocalStr), 0, LocalStr.Length, System.Net.Sockets.SocketFlags.None, AddressOf SendCallback, sockClient)
                                Catch ex As Exception
                                End Try
                        End Select

                        ' With blnAckOff set, a WAIT_ACK command does not wait: the loop exits
                        ' right after the write. If blnRcvTimeOut still shows a timeout from the
                        ' previous wait, the link is declared lost instead.
                        If (ssnStat = SendStateNum.WAIT_ACK) Then

                            If blnAckOff Then

                                If Not blnRcvTimeOut Then
                                    Exit Do
                                Else
                                    respDevice.Set()
                                    respReconnect.Set()
                                    intAppStat = AppStateNum.APP_OFFLINE

                                    Dim func As New frmControlcmbAddrDelegate(AddressOf cmbAddr_Access)
                                    BeginInvoke(func)
                                    blnAckOff = False
                                    Return
                                End If
                            End If
                        End If

                        ' The identity query gets TIM_TMO_ADDR, 10 ticks, and every other request
                        ' gets SW_MANU_SWEEP, 100 ticks.
                        If ssnStat = SendStateNum.REQ_IDN Then
                            blnRcvTimeOut = False

                            tmManage.lngTmo = TIM_TMO_ADDR

                        Else
                            blnRcvTimeOut = False

                            tmManage.lngTmo = SW_MANU_SWEEP
                        End If

                        ' Only a Set issued after the Reset before the send ends the wait. Timer_Tick
                        ' sets it on timeout, and FormClosed sets it so a closing form is not held here.
                        receiveDone.WaitOne()

                        ' When no retries are left, respDevice releases InitialSequence and
                        ' respReconnect releases a waiting Reconnect. The state goes offline, and
                        ' cmbAddr_Access is posted to the UI thread.
                        If blnRcvTimeOut Then
                            If intRetry <= 0 Then
                                respDevice.Set()
                                intAppStat = AppStateNum.APP_OFFLINE
                                respReconnect.Set()

                                Dim func As New frmControlcmbAddrDelegate(AddressOf cmbAddr_Access)
                                BeginInvoke(func)
                                Return
                            Else
                                ' Each timeout uses up one retry and resends. For the identity
                                ' query, the first retry (intRetry going from 5 to 4) stores the
                                ' command and later retries restore it, so every resend repeats
                                ' the original text.
                                intRetry = intRetry - 1

                                If ssnStat = SendStateNum.REQ_IDN Then
                                    If intRetry = SEND_RETRY_MAX - 1 Then
                                        strBackup = LocalStr
                                    Else
                                        LocalStr = strBackup
                                    End If
                                End If
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                Else
                    ' Polling an empty queue with a 10 ms sleep keeps this loop from spinning.
                    Threading.Thread.Sleep(10)
                End If
            Loop
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DataSend", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cmbAddr_Access()
        ' This runs on the UI thread after DataSend gives up on the link. It marks the output off
        ' locally and turns off the stop events and logging, so CheckStopEvent and ControlManager
        ' stop acting on the last readings. Address selection is enabled for a new attempt.
        pspPS(intDevAddr).intOutput = OUT_OFF
        blnControl_Ena = True
        seStopEvent.blnStopEvent_Ena = False

        mfLogData.blnMeasFileEna = False

        frmControl.cmbAddr_Enab_True()


    End Sub

    Private Sub InitialSequence()
        ' This identity handshake runs once per session on thInitSeq and acts only in APP_INIT. It
        ' queues the address select with the identity query, then blocks on respDevice, which is
        ' set both on a reply and on giving up.
        If AppStateNum.APP_INIT <> Me.intAppStat Then Return

        respDevice.Reset()

        If AppStateNum.APP_OFFLINE = Me.intAppStat Then
            Return
        End If
        EnqueSend("A" & intDevAddr.ToString & ",@TK18", SendStateNum.REQ_IDN)

        respDevice.WaitOne()  'call by cmbAddr or thInitSeq

        ' blnRcvTimeOut tells the two outcomes apart. On success it switches WAIT_ACK to no-wait
        ' mode and queues the alarm clear plus the TK17, TK0 and TK9 queries, whose replies
        ' DataAnalyze stores. It then sets APP_PROGRAM_STOP, which starts ControlManager's
        ' polling.
        If Not blnRcvTimeOut Then
            blnAckOff = True
            EnqueSend("AR1", SendStateNum.WAIT_ACK)
            EnqueSend("@TK17", SendStateNum.REQ_TK17)
            EnqueSend("TK0", SendStateNum.REQ_VOLT)
            EnqueSend("TK9", SendStateNum.REQ_TK9)

            intAppStat = AppStateNum.APP_PROGRAM_STOP
        End If
    End Sub

    ''' <summary>
    ''' This runs on thReconnect. A live session is stopped first: the queue is drained, a RECONNECT
    ''' entry makes DataSend exit, and ControlManager leaves when it sees that tag, with up to 10 s
    ''' allowed. The threads are then joined, the link closed, the threads rebuilt and the link
    ''' reopened. Restarting the threads makes InitialSequence repeat the handshake.
    ''' </summary>
    Public Sub Reconnect()
        Dim req As SendReq = Nothing

        ' A reconnect requested while the handshake is still in APP_INIT does nothing.
        If AppStateNum.APP_INIT = Me.intAppStat Then Return
        If AppStateNum.APP_OFFLINE <> Me.intAppStat Then
            ' After draining, RECONNECT is the next entry DataSend takes, without working through
            ' any commands that were pending.
            Do
                Me.qSend.TryDequeue(req)
            Loop While Me.qSend.Count <> 0

            EnqueSend("RECONNECT", SendStateNum.RECONNECT)
            respReconnect.Reset()
            ' With no signal within 10000 ms, this returns and the link is left as it is. It also
            ' returns if the sender ended the link in the meantime and the state is now offline.
            If respReconnect.WaitOne(10000) Then
                If AppStateNum.APP_OFFLINE = Me.intAppStat Then
                    Return
                End If
            Else
                Return
            End If
        End If

        ' All three threads must have ended before new Thread objects replace the fields below.
        thCtrlMan.Join()
        thDataSend.Join()
        thInitSeq.Join()

        Select Case cpConfig.intInterface
            Case IF_RS232C
                Try
                    If SerialPort.IsOpen Then
                        SerialPort.Close()
                    End If
                Catch ex As Exception
                End Try
            Case IF_TCPIP
                Try
                    sockClient.Close()
                Catch ex As Exception
                End Try
        End Select

        ' APP_INIT is set before the new threads start, so InitialSequence passes its state check
        ' and ControlManager skips polling until the handshake ends. The old Thread objects cannot
        ' be restarted, so new ones are created.
        Me.intAppStat = AppStateNum.APP_INIT

        'スレッド再生成
        Me.thCtrlMan = New Threading.Thread(AddressOf ControlManager)
        Me.thDataSend = New Threading.Thread(AddressOf DataSend)
        Me.thInitSeq = New Threading.Thread(AddressOf InitialSequence)
        ' MeasFile returns only in APP_OFFLINE, so after a reconnect from a live session its
        ' thread is usually still alive and is kept.
        If Not (Me.thMeasFile.IsAlive) Then
            Me.thMeasFile = New Threading.Thread(AddressOf MeasFile)
        End If

        'Initialize Interface
        ' On the UI thread: the routines set the status label and may show a message.
        Select Case (cpConfig.intInterface)
            Case IF_RS232C
                Me.Invoke(New Action(Of String, Integer, Integer)(AddressOf SerialPort_Initialize), cpConfig.strComName, cpConfig.intComRate, cpConfig.intComParity)

            Case IF_TCPIP
                Me.Invoke(New Action(Of String, Integer)(AddressOf TcpClient_Initialize), cpConfig.strHostIp, cpConfig.intHostPort)
        End Select


        ' A second drain removes anything queued between the first drain and now.
        Do
            Me.qSend.TryDequeue(req)
        Loop While Me.qSend.Count <> 0

        ' Leftover partial reply text from the old link is dropped so it cannot join the first new
        ' reply.
        Me.sbRcvData.Clear()

        'スレッド起動
        Me.thCtrlMan.Priority = Threading.ThreadPriority.AboveNormal
        Me.thCtrlMan.Name = "thCtrlMan"
        Me.thCtrlMan.Start()

        Me.thDataSend.Priority = Threading.ThreadPriority.Highest
        Me.thDataSend.Name = "thDataSend"
        Me.thDataSend.Start()

        Me.thInitSeq.Name = "thInitSeq"
        Me.thInitSeq.Start()

        ' A new logging thread starts with blnInitDone cleared, so its first sample opens a fresh
        ' file.
        If Not (Me.thMeasFile.IsAlive) Then
            Me.thMeasFile.Name = "thMeasFile"
            Me.thMeasFile.Start()
            Me.mfLogData.blnInitDone = False
        End If

        'タイマーイベントイネーブル
        Timer.Enabled = True

        '変数初期化
        tmManage.lngMeas = 0

        'プログラム制御部状態制御変数初期化
        Me.pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

        '停止機能初期化
        seStopEvent.blnStopEvent_Ena = False
        seStopEvent.blnVoltLower_Ena = False
        seStopEvent.blnVoltUpper_Ena = False
        seStopEvent.blnVoltLower_Act = False
        seStopEvent.swElapsedTime = New Stopwatch
    End Sub

    Public Sub SetDevAddr(ByVal addr As Integer)
        intDevAddr = addr
    End Sub

    '-----------------------------------------------------------------------
    Public Sub SetCv(ByVal volt As Double)
        ' Each setter stores the value before queueing it, so pspPS shows the new setpoint before
        ' the device answers. The number uses the quantity's digit count; 12.347 with 2 digits is
        ' sent as "OV12.35".
        pspPS(intDevAddr).dblVolt = volt
        EnqueSend("OV" & volt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
    End Sub

    Public Sub SetCc(ByVal curr As Double)
        pspPS(intDevAddr).dblCurr = curr
        EnqueSend("OC" & curr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
    End Sub

    Public Sub SetOvp(ByVal ovp As Double)
        pspPS(intDevAddr).dblOvp = ovp
        EnqueSend("LV" & ovp.ToString("F" & pspPS(intDevAddr).intOvp_Digit.ToString), SendStateNum.WAIT_ACK)
    End Sub

    Public Sub SetOcp(ByVal ocp As Double)
        pspPS(intDevAddr).dblOcp = ocp
        EnqueSend("LC" & ocp.ToString("F" & pspPS(intDevAddr).intOcp_Digit.ToString), SendStateNum.WAIT_ACK)
    End Sub

    Public Sub SetOutput(ByVal out As Integer)
        ' With global output on, one entry carries two lines: an output command for address 0,
        ' then "A" and the current address, the same select prefix InitialSequence uses. Without
        ' it, only OT0 or OT1 is sent.
        pspPS(intDevAddr).intOutput = out

        If out = OUT_OFF Then
            If frmControl.blnGlobalOutp Then
                EnqueSend("A0,OT0" & vbCrLf & "A" & intDevAddr.ToString, SendStateNum.WAIT_ACK)
            Else
                EnqueSend("OT0", SendStateNum.WAIT_ACK)
            End If
        Else
            If frmControl.blnGlobalOutp Then
                EnqueSend("A0,OT1" & vbCrLf & "A" & intDevAddr.ToString, SendStateNum.WAIT_ACK)
            Else
                EnqueSend("OT1", SendStateNum.WAIT_ACK)
            End If
            ' Start time of the ON period, which names the log file and its elapsed column.
            mfLogData.dtStartDate = DateTime.Now
        End If
    End Sub


    Public Sub SetDeltaR(ByVal r As Double)
        pspPS(intDevAddr).dblDeltaR = r
        ' Unlike the two-letter commands, this one has a space between "RES" and its value.
        EnqueSend("RES " & r.ToString("F" & pspPS(intDevAddr).intDeltaR_Digit.ToString), SendStateNum.WAIT_ACK)
    End Sub

    Public Sub SetAlmCle()
        EnqueSend("AR1", SendStateNum.WAIT_ACK)
    End Sub


    '----------------------------------------------------------
    Public Function ResetCv() As Double
        ' These return the cached setpoint from pspPS, not a value read back from the device.
        Return pspPS(intDevAddr).dblVolt
    End Function

    Public Function ResetCc() As Double
        Return pspPS(intDevAddr).dblCurr
    End Function

    Public Function ResetDr() As Double
        Return pspPS(intDevAddr).dblDeltaR
    End Function

    Public Sub SetFreeCmd(ByVal cmd As String)
        EnqueSend(cmd, SendStateNum.REQ_FREE)
    End Sub

    ''' <summary>
    ''' This copies the first pm.intIndexEnd rows, or none when the count is 0, so pr must hold at
    ''' least that many rows. ProgramRun never indexes past intIndexEnd - 1, so older rows beyond it
    ''' are left in place but unused.
    ''' </summary>
    Public Sub SetProgramParam(ByVal pm As ProgramManage, ByVal pr As ProgramRow())
        Dim i As Integer

        pmPrgManage = pm

        For i = 0 To pm.intIndexEnd - 1
            prPrgData(i) = pr(i)
        Next

    End Sub

    ''' <summary>
    ''' Timer_Tick calls this on every tick. A hit clears blnStopEvent_Ena so later ticks skip every
    ''' test until it is armed again. It also stops a running program, switches off this device's
    ''' output, gives the controls back and logs the cause. Each condition's own enable is set again
    ''' after its test, so it is ready for the next session.
    ''' </summary>
    Public Sub CheckStopEvent()

        If seStopEvent.blnStopEvent_Ena Then

            If seStopEvent.blnElapsedTime_Ena Then
                ' lngElapsedTime is in milliseconds. For example, 3600000 ends the output once
                ' tspnElapsedTime reaches one hour.
                If (seStopEvent.lngElapsedTime <= tspnElapsedTime.TotalMilliseconds) Then
                    seStopEvent.blnElapsedTime_Ena = False
                    seStopEvent.blnStopEvent_Ena = False
                    If AppStateNum.APP_PROGRAM_RUN = intAppStat Then
                        intAppStat = AppStateNum.APP_PROGRAM_STOP
                    End If

                    ' blnGlobalOutp is cleared around SetOutput so only this address receives the
                    ' plain "OT0" form; the flag is restored afterwards.
                    Dim blnTemp As Boolean = frmControl.blnGlobalOutp
                    frmControl.blnGlobalOutp = False
                    SetOutput(OUT_OFF)
                    frmControl.blnGlobalOutp = blnTemp
                    frmControl.Control_Enable_True()
                    frmControl.Get_PrgStop()
                    frmMonitor.AddLog("最大実行時間", Color.Black)

                    mfLogData.blnMeasFileEna = False
                End If

                seStopEvent.blnElapsedTime_Ena = True
            End If

            If seStopEvent.blnVoltUpper_Ena Then
                ' The comparison is strict: a limit of 10.0 trips at a reading of 10.01 but not at
                ' 10.0.
                If seStopEvent.dblVoltUpper < pspPS(intDevAddr).dblMeasVolt Then
                    seStopEvent.blnVoltUpper_Ena = False
                    seStopEvent.blnStopEvent_Ena = False
                    If AppStateNum.APP_PROGRAM_RUN = intAppStat Then
                        intAppStat = AppStateNum.APP_PROGRAM_STOP
                    End If
                    Dim blnTemp As Boolean = frmControl.blnGlobalOutp
                    frmControl.blnGlobalOutp = False
                    SetOutput(OUT_OFF)
                    frmControl.blnGlobalOutp = blnTemp
                    frmControl.Control_Enable_True()
                    frmControl.Get_PrgStop()
                    blnControl_Ena = False
                    frmMonitor.AddLog("電圧上限", Color.Black)

                    mfLogData.blnMeasFileEna = False
                End If

                seStopEvent.blnVoltUpper_Ena = True
            End If

            ' The lower limit works in two stages. With a 5 V limit and the output starting at 0
            ' V, nothing happens until a reading goes above 5 V and arms it. A later reading below
            ' 5 V then stops the output. A start from 0 therefore does not trip it at once.
            If seStopEvent.blnVoltLower_Ena Then
                If Not seStopEvent.blnVoltLower_Act Then
                    If seStopEvent.dblVoltLower < pspPS(intDevAddr).dblMeasVolt Then
                        seStopEvent.blnVoltLower_Act = True
                    End If
                Else
                    If pspPS(intDevAddr).dblMeasVolt < seStopEvent.dblVoltLower Then

                        seStopEvent.blnVoltLower_Act = False
                        seStopEvent.blnVoltLower_Ena = False
                        seStopEvent.blnStopEvent_Ena = False

                        If AppStateNum.APP_PROGRAM_RUN = intAppStat Then
                            intAppStat = AppStateNum.APP_PROGRAM_STOP
                        End If
                        Dim blnTemp As Boolean = frmControl.blnGlobalOutp
                        frmControl.blnGlobalOutp = False
                        SetOutput(OUT_OFF)
                        frmControl.blnGlobalOutp = blnTemp
                        frmControl.Control_Enable_True()
                        frmControl.Get_PrgStop()
                        frmMonitor.AddLog("電圧下限", Color.Black)

                        mfLogData.blnMeasFileEna = False
                    End If
                End If

                seStopEvent.blnVoltLower_Ena = True

            End If

            ' The upper current limit follows the same pattern as the upper voltage limit, using
            ' the measured current.
            If seStopEvent.blnCurrUpper_Ena Then
                If seStopEvent.dblCurrUpper < pspPS(intDevAddr).dblMeasCurr Then
                    seStopEvent.blnCurrUpper_Ena = False
                    seStopEvent.blnStopEvent_Ena = False
                    If AppStateNum.APP_PROGRAM_RUN = intAppStat Then
                        intAppStat = AppStateNum.APP_PROGRAM_STOP
                    End If
                    Dim blnTemp As Boolean = frmControl.blnGlobalOutp
                    frmControl.blnGlobalOutp = False
                    SetOutput(OUT_OFF)
                    frmControl.blnGlobalOutp = blnTemp
                    frmControl.Control_Enable_True()
                    frmControl.Get_PrgStop()
                    frmMonitor.AddLog("電流上限", Color.Black)

                    mfLogData.blnMeasFileEna = False
                End If

                seStopEvent.blnCurrUpper_Ena = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' ProgramStart, ProgramStop and ProgramPause only post a request in pcProgramCtrl, and
    ''' ControlManager acts on it within about 10 ms. In a state with no such transition they return
    ''' without posting.
    ''' </summary>
    Public Sub ProgramStart()
        Select Case intAppStat
            Case AppStateNum.APP_INIT
                Return
            Case AppStateNum.APP_PROGRAM_STOP
                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_START
            Case AppStateNum.APP_PROGRAM_RUN
                Return
            Case AppStateNum.APP_PROGRAM_PAUSE
                ' Resuming pushes the row deadline forward by the paused span, so the row keeps
                ' the time it had left. A row paused with 2 s left for 30 s still runs 2 s after
                ' resuming. The span is also added to lngPauseElapsedTime.
                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_START
                lngPauseElapsedTime = lngPauseElapsedTime + (DateTime.Now.Ticks - lngPauseDateTime)
                lngpreDateTime = lngpreDateTime + (DateTime.Now.Ticks - lngPauseDateTime)
                lngPauseDateTime = 0
            Case AppStateNum.APP_ALARM
                Return
        End Select
    End Sub

    Public Sub ProgramStop()
        Select Case intAppStat
            Case AppStateNum.APP_INIT
                Return
            Case AppStateNum.APP_PROGRAM_STOP
                Return
            Case AppStateNum.APP_PROGRAM_RUN
                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_STOP
                ' A non-zero lngPauseDateTime means a pause began and has not been closed. Its
                ' span is added to the total before it is cleared.
                If lngPauseDateTime <> 0 Then
                    lngPauseElapsedTime = lngPauseElapsedTime + (DateTime.Now.Ticks - lngPauseDateTime)
                    lngPauseDateTime = 0

                End If
            Case AppStateNum.APP_PROGRAM_PAUSE
                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_STOP
                If lngPauseDateTime <> 0 Then
                    lngPauseElapsedTime = lngPauseElapsedTime + (DateTime.Now.Ticks - lngPauseDateTime)
                    lngPauseDateTime = 0
                End If
            Case AppStateNum.APP_ALARM
                Return
        End Select
    End Sub

    Public Sub ProgramPause()
        Select Case intAppStat
            Case AppStateNum.APP_INIT
                Return
            Case AppStateNum.APP_PROGRAM_STOP
                Return
            Case AppStateNum.APP_PROGRAM_RUN
                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_PAUSE
                ' This stores the pause start in ticks; ProgramStart and ProgramStop later turn it
                ' into a span.
                lngPauseDateTime = DateTime.Now.Ticks

            Case AppStateNum.APP_PROGRAM_PAUSE
                Return
            Case AppStateNum.APP_ALARM
                Return
        End Select
    End Sub

    ''' <summary>
    ''' ProgramControl applies one row when it becomes current. PRG_OFF switches the output off and
    ''' then loads the setpoints. PRG_STEP loads them with the controlling quantity first (voltage
    ''' in CV mode, current in CC mode) and then switches on. PRG_SWEEP ramps to the row's targets:
    ''' on the device when slew is enabled, otherwise in software through ProgramControlSweep.
    ''' </summary>
    Public Sub ProgramControl(ByVal row As ProgramRow)
        Select Case (row.intCtrl)
            Case PRG_OFF
                '-----------------------------------------------------------------------------
                pspPS(intDevAddr).dblVolt = row.dblVolt
                pspPS(intDevAddr).dblCurr = row.dblCurr
                pspPS(intDevAddr).intOutput = OUT_OFF

                EnqueSend("OT0", SendStateNum.WAIT_ACK)
                EnqueSend("OV" & row.dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                EnqueSend("OC" & row.dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)

            Case PRG_STEP
                '-----------------------------------------------------------------------------
                pspPS(intDevAddr).dblVolt = row.dblVolt
                pspPS(intDevAddr).dblCurr = row.dblCurr
                pspPS(intDevAddr).intOutput = OUT_ON

                If pmPrgManage.intMode = MODE_CV Then
                    EnqueSend("OV" & row.dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                    EnqueSend("OC" & row.dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                    EnqueSend("OT1", SendStateNum.WAIT_ACK)
                Else
                    EnqueSend("OC" & row.dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                    EnqueSend("OV" & row.dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                    EnqueSend("OT1", SendStateNum.WAIT_ACK)
                End If

            Case PRG_SWEEP
                '-----------------------------------------------------------------------------------------------------
                If pspPS(intDevAddr).blnSlew_Ena = True Then
                    If (pmPrgManage.intMode = MODE_CV) Then
                        ' The rate is the distance from the present setpoint to the target divided
                        ' by the row time. From 0 V to 10 V in 5 s it is 2 per second, kept inside
                        ' the slew minimum and maximum. A time of 0 gives 0, which the clamp
                        ' raises to the minimum when the minimum is above 0.
                        If 0.0 = row.dblTime Then
                            pmPrgManage.dblSlew = 0.0
                        Else
                            pmPrgManage.dblSlew = Math.Abs((pspPS(intDevAddr).dblVolt - row.dblVolt) / row.dblTime)
                        End If

                        If pspPS(intDevAddr).dblVoltSlew_MAX < pmPrgManage.dblSlew Then
                            pmPrgManage.dblSlew = pspPS(intDevAddr).dblVoltSlew_MAX
                        End If

                        If pmPrgManage.dblSlew < pspPS(intDevAddr).dblVoltSlew_min Then
                            pmPrgManage.dblSlew = pspPS(intDevAddr).dblVoltSlew_min
                        End If

                        ' The slew-rate mode is selected and the same rate is sent for rise and
                        ' fall before the new targets, then the output is switched on. pspPS takes
                        ' the targets only after the commands are queued.
                        EnqueSend("OUTP:MODE 2", SendStateNum.WAIT_ACK)
                        EnqueSend("VOLT:SLEW:RIS " & pmPrgManage.dblSlew.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("VOLT:SLEW:FALL " & pmPrgManage.dblSlew.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("VOLT " & row.dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("CURR " & row.dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)

                        EnqueSend("OUTP ON", SendStateNum.WAIT_ACK)

                        pspPS(intDevAddr).dblVolt = row.dblVolt
                        pspPS(intDevAddr).dblCurr = row.dblCurr
                        pspPS(intDevAddr).intOutput = OUT_ON
                    Else
                        If 0.0 = row.dblTime Then
                            pmPrgManage.dblSlew = 0.0
                        Else
                            pmPrgManage.dblSlew = Math.Abs((pspPS(intDevAddr).dblCurr - row.dblCurr) / row.dblTime)
                        End If

                        If pspPS(intDevAddr).dblCurrSlew_MAX < pmPrgManage.dblSlew Then
                            pmPrgManage.dblSlew = pspPS(intDevAddr).dblCurrSlew_MAX
                        End If

                        If pmPrgManage.dblSlew < pspPS(intDevAddr).dblCurrSlew_min Then
                            pmPrgManage.dblSlew = pspPS(intDevAddr).dblCurrSlew_min
                        End If

                        EnqueSend("OUTP:MODE 3", SendStateNum.WAIT_ACK)
                        EnqueSend("CURR:SLEW:RIS " & pmPrgManage.dblSlew.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("CURR:SLEW:FALL " & pmPrgManage.dblSlew.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("CURR " & row.dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("VOLT " & row.dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("OUTP ON", SendStateNum.WAIT_ACK)

                        pspPS(intDevAddr).dblVolt = row.dblVolt
                        pspPS(intDevAddr).dblCurr = row.dblCurr
                        pspPS(intDevAddr).intOutput = OUT_ON
                    End If
                Else
                    ' Without device slew, the output starts at the present setpoint rather than
                    ' the target. ProgramRun then calls ProgramControlSweep about every 100 ms to
                    ' move it. dblSlew is stored here as change per millisecond, so 10 V over 5 s
                    ' gives 0.002.
                    If pmPrgManage.intMode = MODE_CV Then

                        If (0.0 = row.dblTime * 1000) Then
                            pmPrgManage.dblSlew = 0.0
                        Else
                            pmPrgManage.dblSlew = ((row.dblVolt - pspPS(intDevAddr).dblVolt) / (row.dblTime * 1000.0))
                        End If

                        pspPS(intDevAddr).dblCurr = row.dblCurr
                        pspPS(intDevAddr).intOutput = OUT_ON

                        EnqueSend("OV" & pspPS(intDevAddr).dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("OC" & row.dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("OT1", SendStateNum.WAIT_ACK)
                    Else
                        If (0.0 = row.dblTime * 1000) Then
                            pmPrgManage.dblSlew = 0.0
                        Else
                            pmPrgManage.dblSlew = ((row.dblCurr - pspPS(intDevAddr).dblCurr) / (row.dblTime * 1000.0))
                        End If

                        pspPS(intDevAddr).dblVolt = row.dblVolt
                        pspPS(intDevAddr).intOutput = OUT_ON

                        EnqueSend("OC" & pspPS(intDevAddr).dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("OV" & row.dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("OT1", SendStateNum.WAIT_ACK)
                    End If

                End If
        End Select
    End Sub

    ''' <summary>
    ''' This is one software ramp step. The rest of the row is split into 100 ms steps, and the
    ''' setpoint moves by the remaining distance divided by that count, so late steps still end on
    ''' the target. From 0 to 10 V over 5 s, 0 ms gives 50 steps of 0.2 V. Once under 100 ms remain
    ''' (after 4900 ms), the target is set directly.
    ''' </summary>
    Private Sub ProgramControlSweep(ByVal row As ProgramRow)
        Dim dblSlew As Double
        If pmPrgManage.intMode = MODE_CV Then
            If (row.dblTime * 1000 - swProgram.ElapsedMilliseconds) / 100 < 1 Then
                pspPS(intDevAddr).dblVolt = row.dblVolt
            Else
                dblSlew = (row.dblVolt - pspPS(intDevAddr).dblVolt) / ((row.dblTime * 1000 - swProgram.ElapsedMilliseconds) / 100)
                ' Dividing by at least one step keeps each move within the remaining distance.
                ' Rising ramps are also capped at the target, and falling ramps at 0.
                If pspPS(intDevAddr).dblVolt <= row.dblVolt Then
                    pspPS(intDevAddr).dblVolt += dblSlew
                    If row.dblVolt < pspPS(intDevAddr).dblVolt Then
                        pspPS(intDevAddr).dblVolt = row.dblVolt
                    End If
                Else
                    pspPS(intDevAddr).dblVolt += dblSlew
                    If pspPS(intDevAddr).dblVolt < 0.0 Then
                        pspPS(intDevAddr).dblVolt = 0.0
                    End If
                End If
            End If

            EnqueSend("OV" & pspPS(intDevAddr).dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
        Else
            If (row.dblTime * 1000 - swProgram.ElapsedMilliseconds) / 100 < 1 Then
                pspPS(intDevAddr).dblCurr = row.dblCurr
            Else
                dblSlew = (row.dblCurr - pspPS(intDevAddr).dblCurr) / ((row.dblTime * 1000 - swProgram.ElapsedMilliseconds) / 100)
                If pspPS(intDevAddr).dblCurr <= row.dblCurr Then
                    pspPS(intDevAddr).dblCurr += dblSlew
                    If row.dblCurr < pspPS(intDevAddr).dblCurr Then
                        pspPS(intDevAddr).dblCurr = row.dblCurr
                    End If
                Else
                    pspPS(intDevAddr).dblCurr += dblSlew
                    If pspPS(intDevAddr).dblCurr < 0.0 Then
                        pspPS(intDevAddr).dblCurr = 0.0
                    End If
                End If
            End If

            EnqueSend("OC" & pspPS(intDevAddr).dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
        End If

    End Sub

    ''' <summary>
    ''' A sweep row (PRG_SWEEP) on a slew-capable unit is mid-ramp. Pinning the setpoint
    ''' to the measured value holds the output where it is instead of letting the ramp finish.
    ''' </summary>
    Private Sub ProgramRunToPause()
        ' Stop, unlike Reset, keeps the row's elapsed time, so ProgramPauseToRun continues the row
        ' where it paused.
        swProgram.Stop()
        If (PRG_SWEEP = prPrgData(pmPrgManage.intIndex).intCtrl) Then
            If pspPS(intDevAddr).blnSlew_Ena = True Then
                If (MODE_CV = pmPrgManage.intMode) Then
                    EnqueSend("OV" & pspPS(intDevAddr).dblMeasVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                    pspPS(intDevAddr).dblVolt = pspPS(intDevAddr).dblMeasVolt
                Else
                    EnqueSend("OC" & pspPS(intDevAddr).dblMeasCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                    pspPS(intDevAddr).dblCurr = pspPS(intDevAddr).dblMeasCurr
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This holds a mid-ramp sweep the same way ProgramRunToPause does, but resets the row
    ''' stopwatch, so the row cannot resume.
    ''' </summary>
    Private Sub ProgramRunToStop()

        swProgram.Reset()
        If (PRG_SWEEP = prPrgData(pmPrgManage.intIndex).intCtrl) Then
            If pspPS(intDevAddr).blnSlew_Ena = True Then
                If (MODE_CV = pmPrgManage.intMode) Then
                    EnqueSend("OV" & pspPS(intDevAddr).dblMeasVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                    pspPS(intDevAddr).dblVolt = pspPS(intDevAddr).dblMeasVolt
                Else
                    EnqueSend("OC" & pspPS(intDevAddr).dblMeasCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                    pspPS(intDevAddr).dblCurr = pspPS(intDevAddr).dblMeasCurr
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This is the first step of a run: the index goes to 0, the loop count to 1, the row stopwatch
    ''' restarts and row 0 is applied. The deadline is now plus the time of the row at intIndex on
    ''' entry, at 10^7 ticks per second, so a 5 s row ends 50000000 ticks later. A zero
    ''' tspnElapsedTime also restarts the log's start time.
    ''' </summary>
    Private Sub ProgramRunOnce()

        If TimeSpan.Zero = Me.tspnElapsedTime Then
            Me.mfLogData.dtStartDate = DateTime.Now
            lngpreDateTime = Me.mfLogData.dtStartDate.Ticks + CLng(Me.prPrgData(pmPrgManage.intIndex).dblTime * (10 ^ 7))
        Else
            lngpreDateTime = DateTime.Now.Ticks + CLng(Me.prPrgData(pmPrgManage.intIndex).dblTime * (10 ^ 7))
        End If

        pmPrgManage.intIndex = 0
        pmPrgManage.lngLoop = 1
        swProgram.Reset()
        swProgram.Start()
        pmPrgManage.lngLap = swProgram.ElapsedMilliseconds


        ProgramControl(prPrgData(pmPrgManage.intIndex))
    End Sub

    ''' <summary>
    ''' ControlManager calls this about every 10 ms during a run. Once the row deadline passes, it
    ''' moves to the next row, or at the last row counts a loop and either wraps to row 0 or ends.
    ''' The next deadline is added to the old one, not to Now, so late passes do not stretch the
    ''' schedule: 5 s rows started at T end at T+5 s, T+10 s and so on.
    ''' </summary>
    Private Sub ProgramRun()

        If (Me.lngpreDateTime <= DateTime.Now.Ticks) Then
            If Me.pmPrgManage.intIndex = (Me.pmPrgManage.intIndexEnd - 1) Then
                ' A lngLoopEnd of 0 means endless looping, and the counter then stops at
                ' Long.MaxValue instead of overflowing.
                If 0 < pmPrgManage.lngLoopEnd Then '終了トータル回数が指定されている場合

                    ' With lngLoopEnd 3, the program ends when the last row of the third pass
                    ' expires. The last row's setpoints are sent, and ProgramEndTofrmControl runs
                    ' on the UI thread.
                    If (pmPrgManage.lngLoop = pmPrgManage.lngLoopEnd) Then '繰り返し回数が満たされているかチェック
                        intAppStat = AppStateNum.APP_PROGRAM_STOP  '終了トータル回数が満たされればプログラムを停止
                        '停止時の電圧電流設定
                        pspPS(intDevAddr).dblVolt = prPrgData(pmPrgManage.intIndex).dblVolt
                        pspPS(intDevAddr).dblCurr = prPrgData(pmPrgManage.intIndex).dblCurr
                        EnqueSend("OV" & pspPS(intDevAddr).dblVolt.ToString("F" & pspPS(intDevAddr).intVolt_Digit.ToString), SendStateNum.WAIT_ACK)
                        EnqueSend("OC" & pspPS(intDevAddr).dblCurr.ToString("F" & pspPS(intDevAddr).intCurr_Digit.ToString), SendStateNum.WAIT_ACK)
                        blnControl_Ena = False
                        Dim func As New ProgramEndDelegate(AddressOf ProgramEndTofrmControl)
                        Me.BeginInvoke(func)
                        Return
                    Else
                        pmPrgManage.lngLoop = pmPrgManage.lngLoop + 1 '繰り返し回数を加算
                    End If
                Else
                    If pmPrgManage.lngLoop < Long.MaxValue Then
                        pmPrgManage.lngLoop = pmPrgManage.lngLoop + 1 '繰り返し回数を加算
                    End If
                End If
                pmPrgManage.intIndex = 0
            Else
                ' The finished row's targets become the stored setpoints before the index moves
                ' on, so a software sweep in the next row starts from them.
                pspPS(intDevAddr).dblVolt = prPrgData(pmPrgManage.intIndex).dblVolt
                pspPS(intDevAddr).dblCurr = prPrgData(pmPrgManage.intIndex).dblCurr

                pmPrgManage.intIndex = pmPrgManage.intIndex + 1
            End If
            Me.lngpreDateTime = Me.lngpreDateTime + CLng(Me.prPrgData(pmPrgManage.intIndex).dblTime * (10 ^ 7))

            swProgram.Reset()
            swProgram.Start()
            pmPrgManage.lngLap = swProgram.ElapsedMilliseconds

            'プログラムデータ１実行プロシージャ
            ProgramControl(prPrgData(pmPrgManage.intIndex))
        Else
            If pspPS(intDevAddr).blnSlew_Ena = False Then
                If (prPrgData(pmPrgManage.intIndex).intCtrl = PRG_SWEEP) Then
                    ' The gap must exceed 95 ms. With ControlManager's 10 ms sleep, sweep steps
                    ' come roughly every 100 ms, which is the step size ProgramControlSweep
                    ' assumes.
                    If 95 < (swProgram.ElapsedMilliseconds - pmPrgManage.lngLap) Then
                        ProgramControlSweep(prPrgData(pmPrgManage.intIndex))
                        pmPrgManage.lngLap = swProgram.ElapsedMilliseconds
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' This runs on the UI thread through BeginInvoke from ProgramRun. The output is switched off
    ''' only when blnProgOutp is True; otherwise it stays at the last row's setpoints.
    ''' </summary>
    Private Sub ProgramEndTofrmControl()
        frmControl.Control_Enable_True()
        If blnProgOutp Then
            SetOutput(OUT_OFF)
        End If
        frmControl.Get_PrgStop()
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Sub chkProgStop_CheckedChanged(ByVal bln As Boolean)

        blnProgOutp = bln

    End Sub

    Private Sub ProgramPauseToRun()
        ' Start continues the stopwatch from the value ProgramRunToPause kept.
        swProgram.Start()
    End Sub

    Private Sub ProgramPauseToStop()
        swProgram.Reset()
    End Sub

    ''' <summary>
    ''' This handler runs on the UI thread on each tick. It counts down the reply timeout and checks
    ''' the stop conditions. It follows output changes by comparing intOutput with intOutputOld: on
    ''' ON it enables logging and locks the control form, and in STOP it undoes that on OFF. It also
    ''' keeps the form locks in step with the program state and paces the debug refresh.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        swMainTimer.Reset()
        swMainTimer.Start()

        '受信タイムアウト検出
        If 0 < tmManage.lngTmo Then
            ' A positive lngTmo means a wait is armed. Armed at 10, it reaches 0 on the tenth
            ' tick, which flags the timeout and releases DataSend.
            tmManage.lngTmo = tmManage.lngTmo - 1

            If tmManage.lngTmo <= 0 Then
                blnRcvTimeOut = True
                receiveDone.Set()
            End If
        End If

        '停止条件チェック

        CheckStopEvent()

        'OutON→OFF、OFF→ON
        If pspPS(intDevAddr).intOutput = OUT_ON Then
            frmControl.Get_OutOn()
            ' intOutputOld is updated here so each ON or OFF change is handled only once.
            If pspPS(intDevAddr).intOutputOld <> pspPS(intDevAddr).intOutput Then
                pspPS(intDevAddr).intOutputOld = OUT_ON
                mfLogData.blnMeasFileEna = True

                ' If the controls are not already locked by a program, an output switched on by
                ' hand starts the elapsed-time stopwatch and arms the stop conditions. The
                ' lower-voltage test stays unarmed until the reading rises above its limit.
                If Not (blnControl_Ena) Then
                    seStopEvent.swElapsedTime.Reset()
                    seStopEvent.swElapsedTime.Start()
                    seStopEvent.blnStopEvent_Ena = True
                    seStopEvent.blnVoltLower_Act = False
                    frmControl.Control_Enable_False()
                End If

                If AppStateNum.APP_PROGRAM_RUN = intAppStat Then
                    If Not (blnControl_Ena) Then
                        frmControl.Control_Enable_False()
                        blnControl_Ena = True
                        ProgCont_Enable_False()
                    End If
                End If

            End If
        Else
            frmControl.Get_OutOff()
            If pspPS(intDevAddr).intOutputOld <> pspPS(intDevAddr).intOutput Then
                pspPS(intDevAddr).intOutputOld = OUT_OFF
                ' The two halves differ only in blnControl_Ena, so the test holds whenever the
                ' state is APP_PROGRAM_STOP.
                If (AppStateNum.APP_PROGRAM_STOP = intAppStat And blnControl_Ena) OrElse (AppStateNum.APP_PROGRAM_STOP = intAppStat And Not (blnControl_Ena)) Then

                    frmControl.Control_Enable_True()
                    blnControl_Ena = False

                    seStopEvent.swElapsedTime.Stop()
                    seStopEvent.blnStopEvent_Ena = False
                    seStopEvent.blnVoltLower_Act = False
                    frmControl.Get_OutOff()
                    frmControl.Get_PrgStop()

                    mfLogData.blnMeasFileEna = False

                End If
            End If
        End If


        'OUT OFF→ONによるＴＰＣチェック
        If AppStateNum.APP_PROGRAM_RUN = intAppStat Then
            ' On the first pass of a run whose row 0 is PRG_OFF, the output-on change above may
            ' never come, so the stop conditions are armed here instead. The stopwatch restarts
            ' only while the output is off. Either way, program editing is locked.
            If Not (blnControl_Ena) Then
                If frmControl.prCtrl(0).intCtrl = PRG_OFF Then
                    If pspPS(intDevAddr).intOutputOld = OUT_OFF Then
                        seStopEvent.swElapsedTime.Reset()
                        seStopEvent.swElapsedTime.Start()
                    End If
                    seStopEvent.blnStopEvent_Ena = True
                    seStopEvent.blnVoltLower_Act = False
                    frmControl.Control_Enable_False()

                    blnControl_Ena = True

                End If

                If seStopEvent.blnStopEvent_Ena Then
                    frmControl.Control_Enable_False()
                    blnControl_Ena = True
                End If

                ProgCont_Enable_False()

            End If
        End If

        ' A program that stopped while the output stays on gives the editing controls back, while
        ' the stop conditions stay armed.
        If (blnControl_Ena = True) And (AppStateNum.APP_PROGRAM_STOP = intAppStat) Then

            If (seStopEvent.blnStopEvent_Ena = True) Then
                If (pspPS(intDevAddr).intOutputOld = OUT_ON) Then

                    ProgCont_Enable_True()
                    blnControl_Ena = False

                End If
            End If
        End If

        ' In STOP with the output off but stop conditions still armed, everything is released:
        ' controls, stopwatch, arming and logging.
        If (seStopEvent.blnStopEvent_Ena = True) And (AppStateNum.APP_PROGRAM_STOP = intAppStat) Then
            If (pspPS(intDevAddr).intOutputOld = OUT_OFF) Then
                frmControl.Control_Enable_True()

                seStopEvent.swElapsedTime.Stop()
                seStopEvent.blnStopEvent_Ena = False
                seStopEvent.blnVoltLower_Act = False

                mfLogData.blnMeasFileEna = False
                If (blnControl_Ena = True) Then
                    blnControl_Ena = False
                End If
            End If
        End If

        'デバッグ表示更新
        If 50 < tmManage.lngDebug Then
            tmManage.lngDebug = 0
            frmDebug.RenewalTextBox()
        Else
            tmManage.lngDebug = tmManage.lngDebug + 1
        End If

        ' This stores the duration of the tick in ms, which TP06 returns.
        sbMainTimer.Clear()
        sbMainTimer.Append(swMainTimer.ElapsedMilliseconds.ToString)

    End Sub

    ''' <summary>
    ''' This control thread runs every 10 ms. It applies program requests to intAppStat, steps the
    ''' running program and enqueues the periodic polls. While logging is on, it copies a sample
    ''' into mfLogData and wakes MeasFile at each sample time. It exits on APP_OFFLINE or once
    ''' DataSend has taken a RECONNECT entry.
    ''' </summary>
    Private Sub ControlManager()
        Dim last As Boolean
        Dim intOvershoot As Integer
        Dim swTimeCount As Stopwatch

        Try
            swTimeCount = Stopwatch.StartNew
            Do
                ' Right after Reconnect, ssnStat can still hold RECONNECT from the old session
                ' until the new identity query replaces it. The RECONNECT test is therefore
                ' skipped in APP_INIT so the new thread keeps running.
                If (intAppStat = AppStateNum.APP_OFFLINE) OrElse ((intAppStat <> AppStateNum.APP_INIT) AndAlso (ssnStat = SendStateNum.RECONNECT)) Then
                    Exit Try
                End If

                If (intAppStat <> AppStateNum.APP_INIT) Then
                    Select Case intAppStat
                        ' In APP_ALARM nothing is done and requests stay pending.
                        Case AppStateNum.APP_ALARM

                        Case AppStateNum.APP_PROGRAM_STOP
                            ' A START request only switches the state to RUN here. pcProgramCtrl
                            ' stays at START, so on the next pass the RUN case calls
                            ' ProgramRunOnce.
                            If pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_START Then
                                intAppStat = AppStateNum.APP_PROGRAM_RUN

                            ElseIf pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_STOP Then
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

                                intAppStat = AppStateNum.APP_PROGRAM_STOP
                                ProgramRunToStop()
                            Else
                                ' Any other request made while stopped is dropped.
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE
                            End If
                        ' One pass may handle PAUSE or STOP and then still reach the START check
                        ' below, because the checks are not exclusive; the row step then runs
                        ' only while the state is still RUN.
                        Case AppStateNum.APP_PROGRAM_RUN
                            If pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_PAUSE Then
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

                                intAppStat = AppStateNum.APP_PROGRAM_PAUSE
                                ProgramRunToPause()
                            End If
                            If pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_STOP Then
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

                                intAppStat = AppStateNum.APP_PROGRAM_STOP
                                ProgramRunToStop()
                            End If
                            If pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_START Then
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

                                'プログラムデータ初回実行プロシージャ
                                ProgramRunOnce()
                            ElseIf intAppStat = AppStateNum.APP_PROGRAM_RUN Then
                                ProgramRun()
                            End If
                        ' Resume and stop requests while paused are checked in turn, so a STOP
                        ' posted right after a START still ends the run in the same pass.
                        Case AppStateNum.APP_PROGRAM_PAUSE
                            If pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_START Then
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

                                intAppStat = AppStateNum.APP_PROGRAM_RUN
                                ProgramPauseToRun()
                            End If
                            If pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_STOP Then
                                pmPrgManage.pcProgramCtrl = ProgramCtrlNum.CTRL_NONE

                                intAppStat = AppStateNum.APP_PROGRAM_STOP
                                ProgramPauseToStop()
                            End If
                    End Select
                End If

                ' intOvershoot carries the last period's overshoot so the average stays at
                ' TIM_MEAS. For example, if the poll fires at 104 ms, intOvershoot is 4 and the next
                ' one fires once 95 ms have passed. If a pass runs more than 100 ms late, the
                ' threshold goes negative and the next pass polls at once.
                If (AppStateNum.APP_INIT <> intAppStat) AndAlso _
                   ((TIM_MEAS - intOvershoot - 1) <= CInt(swTimeCount.ElapsedMilliseconds)) Then
                    '100ms毎に状態確認
                    intOvershoot = CInt(swTimeCount.ElapsedMilliseconds) - TIM_MEAS
                    swTimeCount.Reset()
                    swTimeCount.Start()
                    ' Plain mode polls voltage/current and status alternately: V, S, V, S.
                    ' Sequence mode cycles V, S, V, TK8, with the last flag choosing between S and
                    ' TK8. Each poll is about 100 ms apart, so a reading repeats every 200 ms.
                    Select Case ssnMeas
                        Case SendStateNum.REQ_MEAS_VOLT
                            'Dataframe更新：測定電圧
                            EnqueSend("TK5", SendStateNum.REQ_MEAS_VOLT)
                            If blnSeqMode Then
                                If last Then
                                    last = False
                                    ssnMeas = SendStateNum.REQ_TK8
                                Else
                                    last = True
                                    ssnMeas = SendStateNum.REQ_MEAS_STAT
                                End If
                            Else
                                ssnMeas = SendStateNum.REQ_MEAS_STAT
                            End If
                        Case SendStateNum.REQ_MEAS_STAT
                            'Dataframe更新：測定状態
                            EnqueSend("TK4", SendStateNum.REQ_MEAS_STAT)
                            ssnMeas = SendStateNum.REQ_MEAS_VOLT

                        Case SendStateNum.REQ_TK8
                            EnqueSend("TK8", SendStateNum.REQ_TK8)
                            ssnMeas = SendStateNum.REQ_MEAS_VOLT

                    End Select
                End If

                ''''''''''''''''''''''''''''''''''''''''''''''''''
                'ログ対応プロシージャ
                If (Me.mfLogData.blnMeasFileEna) And (cpConfig.blnFileSave) Then
                    If Not (Me.mfLogData.blnInitDone) Then
                        Me.mfLogData.blnInitDone = True
                        mfLogData.intFileIndex = 1
                        mfLogData.lngCount = 0
                    End If


                    ' Sample times step by intSampSec seconds (10000000 ticks each) from the
                    ' previous time, giving a steady rate: with 2 s, samples come at start, +2 s,
                    ' +4 s. An intSampSec of 0 leaves the time unchanged, so every 10 ms pass
                    ' takes a sample.
                    If lngsaveDateTime <= DateTime.Now.Ticks Then
                        Me.mfLogData.dtSamplingDate = DateTime.Now
                        lngsaveDateTime = lngsaveDateTime + (10000000L * cpConfig.intSampSec)

                        '測定データを保存
                        mfLogData.dblMeasVolt = pspPS(intDevAddr).dblMeasVolt
                        mfLogData.dblMeasCurr = pspPS(intDevAddr).dblMeasCurr
                        mfLogData.dblMeasPow = pspPS(intDevAddr).dblMeasPow
                        mfLogData.lngStatus = pspPS(intDevAddr).lngStatus
                        fileReady.Set()
                    End If
                Else
                    ' While logging is off, the first sample time keeps moving to 100 ms (1000000
                    ' ticks) ahead, so logging begins about 100 ms after it is enabled. Clearing
                    ' blnInitDone makes the next enable start a new file.
                    lngsaveDateTime = DateTime.Now.Ticks + 1000000L
                    mfLogData.blnInitDone = False
                    fileReady.Reset()
                End If
                Threading.Thread.Sleep(10)
            Loop
        Catch ex As Exception

            MessageBox.Show(ex.Message, "CtrlMan", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '----------------------------------------------------------------------------------------
    Private Sub tsmiAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiAbout.Click
        frmAbout.StartPosition = FormStartPosition.CenterScreen
        frmAbout.MdiParent = Me
        frmAbout.Show()
    End Sub

    '------------------------------------------------------------------------------------------------------
    Private Sub tsmiConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiConfig.Click
        frmConfig.StartPosition = FormStartPosition.CenterScreen
        frmConfig.Show()
    End Sub

    ''' <summary>
    ''' This sets up a software sweep test: a unit without slew at 0 V and a CV program of three
    ''' rows (intIndexEnd 3). The rows sweep to 10 V in 5 s, step to 0 V for 5 s, then sweep to 10 V
    ''' again. Row 3 is filled but lies past the end. lngLoopEnd 0 makes the program loop without
    ''' end.
    ''' </summary>
    Public Sub TP01()
        pspPS(intDevAddr).blnSlew_Ena = False
        pspPS(intDevAddr).dblVolt = 0
        pspPS(intDevAddr).dblCurr = 42
        pspPS(intDevAddr).dblVoltSlew_MAX = 160
        pspPS(intDevAddr).dblVoltSlew_min = 0
        pspPS(intDevAddr).dblCurrSlew_MAX = 80
        pspPS(intDevAddr).dblCurrSlew_min = 0

        prPrgData(0).dblVolt = 10
        prPrgData(0).dblCurr = 42
        prPrgData(0).intCtrl = PRG_SWEEP
        prPrgData(0).dblTime = 5
        prPrgData(1).dblVolt = 0
        prPrgData(1).dblCurr = 42
        prPrgData(1).intCtrl = PRG_STEP
        prPrgData(1).dblTime = 5
        prPrgData(2).dblVolt = 10
        prPrgData(2).dblCurr = 42
        prPrgData(2).intCtrl = PRG_SWEEP
        prPrgData(2).dblTime = 5
        prPrgData(3).dblVolt = 0
        prPrgData(3).dblCurr = 42
        prPrgData(3).intCtrl = PRG_STEP
        prPrgData(3).dblTime = 5

        pmPrgManage.intIndex = 0
        pmPrgManage.intIndexEnd = 3
        pmPrgManage.lngLoop = 1
        pmPrgManage.lngLoopEnd = 0
        pmPrgManage.intMode = MODE_CV
        pmPrgManage.lngLap = 0
    End Sub

    Public Sub TP05()

        ' This toggles the logging flag by hand, bypassing the output-ON logic in Timer_Tick.
        If (mfLogData.blnMeasFileEna = False) Then
            mfLogData.blnMeasFileEna = True
        Else
            mfLogData.blnMeasFileEna = False
        End If
    End Sub

    Public Function TP06() As String
        Return sbMainTimer.ToString
    End Function

#Region "   メニューイベント"

    ''' <summary>
    ''' Nothing happens before the handshake finishes. Unsaved edits prompt for a save unless
    ''' frmFunction is open, and the edit flag is then cleared. The grid is reset and the title
    ''' shows a new file.
    ''' </summary>
    Private Sub tsmiNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiNew.Click
        Dim ans As DialogResult

        'SC2立ち上げ中
        If intAppStat = AppStateNum.APP_INIT Then Exit Sub

        If frmControl.mblnEdit = True Then
            If frmFunction.Visible = False Then
                ans = MessageBox.Show("編集されたプログラムデータを保存しますか？", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If ans = Windows.Forms.DialogResult.Yes Then
                    'プログラムの編集内容を保存
                    tsmiSave_Click(sender, e)
                End If
                frmControl.mblnEdit = False
            End If
        End If

        frmControl.ProgramEditNew()

        FormRename(" \(新規作成)")
    End Sub
    '-----------------------------------------------------------------------
    Private Sub tsmiOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiOpen.Click
        ' OpenEditFile returns False only for a header without VER1, which shows the error
        ' message. The edit flag is cleared after the dialog even when it was cancelled.
        Dim ans As DialogResult

        'SC2立ち上げ中
        If intAppStat = AppStateNum.APP_INIT Then Exit Sub

        Dim openfiledialog1 As New OpenFileDialog

        If frmControl.mblnEdit = True Then
            ans = MessageBox.Show("編集されたプログラムデータを保存しますか？", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If ans = Windows.Forms.DialogResult.Yes Then
                'プログラムの編集内容を保存
                tsmiSave_Click(sender, e)
            End If
        End If

        Try
            openfiledialog1.FileName = ""

            openfiledialog1.InitialDirectory = cpConfig.strFilePath
            openfiledialog1.Filter = "プログラムデータ(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
            openfiledialog1.FilterIndex = 1
            openfiledialog1.Title = "プログラムデータを開く"
            openfiledialog1.RestoreDirectory = True
            openfiledialog1.CheckFileExists = True
            openfiledialog1.CheckPathExists = True

            If openfiledialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                'プログラムの編集内容を開く
                If OpenEditFile(openfiledialog1.FileName) = True Then

                    sbProgramFileName.Clear()
                    sbProgramFileName.Append(openfiledialog1.FileName)

                    FormRename(sbProgramFileName.ToString)
                Else
                    MessageBox.Show("プログラムデータの読み込みに失敗しました。" & vbCrLf & "プログラムデータの内容が不正です。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

            frmControl.mblnEdit = False
        Catch ex As Exception
            MessageBox.Show(ex.Message & " OpenFile:Exception", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '-----------------------------------------------------------------------
    Private Sub tsmiSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiSave.Click

        'SC2立ち上げ中
        If intAppStat = AppStateNum.APP_INIT Then Exit Sub

        ' The default name is the title text, the current time as yyyyMMdd_HHmmss, and ".csv".
        ' SaveEditFile writes tab-separated text under that extension.
        Dim savefiledialog1 As New SaveFileDialog

        Try
            ' ファイル名に時刻を入れる
            savefiledialog1.FileName = "プログラムデータ" & System.DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".csv"
            savefiledialog1.InitialDirectory = cpConfig.strFilePath
            savefiledialog1.Filter = "プログラムデータ(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
            savefiledialog1.FilterIndex = 1
            savefiledialog1.Title = "プログラムデータに名前を付けて保存"
            savefiledialog1.RestoreDirectory = True
            savefiledialog1.OverwritePrompt = True
            savefiledialog1.CheckPathExists = True

            If savefiledialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                SaveEditFile(savefiledialog1.FileName)

                sbProgramFileName.Clear()
                sbProgramFileName.Append(savefiledialog1.FileName)

                FormRename(sbProgramFileName.ToString())

                frmControl.mblnEdit = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & " SaveFile:Exception", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' This unlocks program editing, address selection and the file menus together;
    ''' ProgCont_Enable_False locks the same set. Timer_Tick calls them around a run.
    ''' </summary>
    Public Sub ProgCont_Enable_True()

        frmControl.txtPrgLoop.Enabled = True
        frmControl.DataGridView1.ReadOnly = False
        frmControl.cmbPrgMode.Enabled = True
        frmControl.cmbAddr.Enabled = True

        tsmiNew.Enabled = True
        tsmiOpen.Enabled = True
        tsmiSave.Enabled = True
        tsmiImport.Enabled = True

    End Sub

    Public Sub ProgCont_Enable_False()

        frmControl.txtPrgLoop.Enabled = False
        frmControl.DataGridView1.ReadOnly = True
        frmControl.cmbPrgMode.Enabled = False
        frmControl.cmbAddr.Enabled = False

        tsmiNew.Enabled = False
        tsmiOpen.Enabled = False
        tsmiSave.Enabled = False
        tsmiImport.Enabled = False

    End Sub

    '-----------------------------------------------------------------------
    Private Sub chkRealview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRealview.Click

        If chkRealview.CheckState = CheckState.Checked Then
            chkRealview.Checked = True
            frmRealTimeViewer.MdiParent = Me
            frmRealTimeViewer.Show()

        Else
            chkRealview.Checked = False
            'リアルタイムビューアー非表示
            frmRealTimeViewer.Close()
        End If

    End Sub

    Private Sub chkProgview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProgview.Click


        If chkProgview.CheckState = CheckState.Checked Then
            chkProgview.Checked = True
            frmControl.Check_Prog()
        Else
            chkProgview.Checked = False
            'プログラムデータビューアー非表示
            frmProgView.Close()
        End If

    End Sub

    Private Sub chkMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonitor.Click

        If chkMonitor.CheckState = CheckState.Checked Then

            chkMonitor.Checked = True
            'モニター表示
            frmMonitor.MdiParent = Me
            frmMonitor.Show()

            frmMonitor.Location = My.Settings.frmMonitorLocation
        Else
            chkMonitor.Checked = False
            ' A minimized window's Location is not its normal position, so it is not saved.
            If frmMonitor.WindowState <> FormWindowState.Minimized Then
                My.Settings.Item("frmMonitorLocation") = frmMonitor.Location
                My.Settings.Save()
            End If
            'モニター非表示
            frmMonitor.Hide()
        End If


    End Sub

    Private Sub chkControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkControl.Click


        If chkControl.CheckState = CheckState.Checked Then

            chkControl.Checked = True
            'コントロール表示
            frmControl.MdiParent = Me
            frmControl.Show()

            frmControl.Location = My.Settings.frmControlLocation
        Else
            chkControl.Checked = False
            If frmControl.WindowState <> FormWindowState.Minimized Then
                My.Settings.Item("frmControlLocation") = frmControl.Location
                My.Settings.Save()
            End If

            'コントロール非表示
            frmControl.Hide()
        End If

    End Sub

    Private Sub tsmiManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiManual.Click
        ' This opens Manual.pdf through the shell, so whatever program is associated with PDF
        ' files shows it. The registry test only checks that one of two App Paths entries for a
        ' PDF reader exists.
        Dim procStartInfo As New ProcessStartInfo()
        Dim procVExp As New Process()
        Dim regkey32 As Microsoft.Win32.RegistryKey
        Dim regkey64 As Microsoft.Win32.RegistryKey
        Dim fname As String

        ' GetCurrentDirectory is the process's working folder, which can differ from the folder
        ' holding the executable.
        fname = System.IO.Directory.GetCurrentDirectory() & "\Manual.pdf"

        regkey32 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\AcroRd32.exe")
        regkey64 = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe")

        If (regkey32 Is Nothing) And (regkey64 Is Nothing) Then

            MessageBox.Show("Adobe Readerがインストールされていません。" & vbCrLf & "マニュアルはPDF形式のため、Adobe Readerのインストールが必要です。" & vbCrLf & vbCrLf & _
                            "Adobe、Acrobat、Adobe Reader、Acrobat Reader、Adobe ロゴは、Adobe Systems Incorporatedの米国ならびに他の国における商標または登録商標です。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub

        End If

        Try
            With procStartInfo
                .FileName = fname
                .CreateNoWindow = False
                .WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            End With

            procVExp.StartInfo = procStartInfo

            Try
                procVExp.Start()
            Catch ex As Exception
                MessageBox.Show("マニュアルのオープンに失敗しました。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch exp As InvalidOperationException
            MessageBox.Show(exp.Message, Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FW_Updater_Boot(ByVal FilePath As String)
        ' This starts an updater from the current directory. In APP_OFFLINE the serial port is
        ' closed first so the updater can open the same port; a live session keeps its port open.
        Dim procStartInfo As New ProcessStartInfo()
        Dim procVExp As New Process()
        Dim fname As String
        Dim currentPath As String

        currentPath = System.IO.Directory.GetCurrentDirectory()
        ' FilePath is appended as is, so it must start with a backslash.
        fname = currentPath & FilePath

        Try
            '同一ポート対応
            If intAppStat = AppStateNum.APP_OFFLINE Then
                Select Case cpConfig.intInterface
                    Case IF_RS232C
                        SerialPort.Close()
                    Case IF_TCPIP
                End Select
            End If

            With procStartInfo
                .FileName = fname
                .CreateNoWindow = False
                .WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            End With

            procVExp.StartInfo = procStartInfo

            Try
                procVExp.Start()
            Catch ex As Exception
                MessageBox.Show("アップデータの起動に失敗しました。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch exp As InvalidOperationException
            MessageBox.Show(exp.Message, Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------
    Private Sub DefaultLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultLocation.Click
        frmControl.DefaultLocation()
        frmMonitor.DefaultLocation()

        If frmProgView.Visible Then
            ' Each viewer's size is half the client width minus 2, and the client height minus the
            ' status strip, the menu strip and 4. A client 1000 pixels wide gives 498.
            frmProgView.Size = New Size(CInt(Me.ClientRectangle.Width / 2) - 2, Me.ClientRectangle.Height - StatusStrip.Height - MenuStrip.Height - 4)
            frmProgView.Location = New Point(0, 0)

            frmProgView.Close()
        End If

        If frmRealTimeViewer.Visible Then
            frmRealTimeViewer.Size = New Size(CInt(Me.ClientRectangle.Width / 2) - 2, Me.ClientRectangle.Height - StatusStrip.Height - MenuStrip.Height - 4)
            frmRealTimeViewer.Location = New Point(CInt(Me.ClientRectangle.Width / 2) - 2, 0)
            frmRealTimeViewer.Close()
        End If
    End Sub

    Private Sub tsmiQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiQuit.Click
        Me.Close()
    End Sub

    Private Sub tsmiFreeCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiFreeCmd.Click
        frmFreeCmd.MdiParent = Me
        frmFreeCmd.Show()
    End Sub

    Private Sub DBG_IntervalDump()
        Me.swDebugTimer.Reset()
        Me.swDebugTimer.Start()
    End Sub

    ''' <summary>
    ''' A reconnect starts only while the label shows the not-connected text. Address selection is
    ''' disabled while it runs. A new Thread is created each time because one can start only once,
    ''' and FormClosed acts on whichever thread the field holds.
    ''' </summary>
    Private Sub ToolStripStatusLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click
        If ToolStripStatusLabel1.Text.Contains("(未接続)") Then
            frmControl.cmbAddr.Enabled = False

            thReconnect = New System.Threading.Thread(AddressOf Reconnect)
            thReconnect.Name = "thReconnect"
            thReconnect.Priority = Threading.ThreadPriority.Lowest
            thReconnect.Start()
        End If
    End Sub

    Private Sub tsmiImport_Click(sender As Object, e As EventArgs) Handles tsmiImport.Click
        Dim ofd As New OpenFileDialog()
        ofd.FileName = ""
        ofd.InitialDirectory = cpConfig.strFilePath
        ofd.Filter = "CSV ファイル(*.csv)|*.csv|テキストファイル(*.txt)|*.txt|すべてのファイル(*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.Title = "測定データを開く"
        ofd.RestoreDirectory = True
        Dim result As DialogResult = ofd.ShowDialog()

        'OKボタンがクリックされたとき、選択されたファイルを読み込む。
        If result = DialogResult.OK Then
            ' The chosen file goes to a new import window shown modally over this one.
            Dim f As New frmImport
            f.FilePath = ofd.FileName
            f.ShowDialog(Me)
        End If
    End Sub
End Class
