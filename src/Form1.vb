' Drives a logic analyzer through three states: Init moves it to Standby, Capture arms a trigger
' and moves it to Capturing, and Stop or a finished capture returns it to Standby. Timer1 polls
' the device while a capture runs, and ReadDataFromLA then copies nine channels of samples into
' m_WaveData. Form1_Paint draws those samples as one trace per channel. After each state change,
' EnableUIControl is called so that the buttons match m_iStep.
Imports LA_VB2008_2015.LaSDK_Class

Public Class Form1

    ''' <summary>
    ''' Each state enables one set of buttons in EnableUIControl, so adding a state means updating
    ''' that method too.
    ''' </summary>
    Public Enum Run_Step
        LA_Not_Initialize
        LA_Standby
        LA_Capturing
    End Enum

    Private m_iStep As Run_Step = Run_Step.LA_Not_Initialize
    Private m_LATrig As New LaSDK_Class.TRIG
    ''' <summary>
    ''' Set only when ReadDataFromLA succeeds and cleared on Init; it gates both saving and
    ''' painting.
    ''' </summary>
    Private m_fHasData As Boolean = False
    Private m_WaveData() As UInt32
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The trigger arrays are Nothing until Initialize sizes them, so this must come first. The
        ' loop then fills lpiCont with 0, 10, …, 150.
        m_LATrig.Initialize()
        For i As Integer = 0 To 15
            m_LATrig.lpiCont(i) = i * 10
        Next

        EnableUIControl()

    End Sub

    Private Sub bnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnInit.Click
        'Initial logic analyzer
        If (ulaSDKInit()) Then
            m_iStep = Run_Step.LA_Standby
            m_fHasData = False

            Dim iLaID As Integer = ulaSDKGetLaID()
            Dim i As Integer = 0
            ' The scan stops at the table's terminating entry, whose wID is 0; an unknown ID
            ' leaves lbModel unchanged.
            While m_InfoLst(i).wID <> 0
                If (m_InfoLst(i).wID = iLaID) Then
                    lbModel.Text = m_InfoLst(i).pName
                    Exit While
                End If
                i += 1
            End While
        End If
        EnableUIControl()
    End Sub

    Private Sub bnCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCapture.Click
        Dim iMode As Integer = LaSDK_Class.SET_TL_MODE
        Dim iMaxSamples As Integer, iLevel As Integer, ret As Boolean

        ' HW_200M_9CH matches the 200 MHz rate set below and the nine channels drawn in Form1_Paint.
        ulaSDKSetHwInfo(iMode, LA_HW_MODE.HW_200M_9CH)

        'Get Max Samples
        iMaxSamples = ulaSDKGetMaxSamplesNum()

        'Set Samples
        ret = ulaSDKSetSamplesNum(iMaxSamples)

        'Set Threshold
        ulaSDKThreshold(0, 1600)

        'Call ulaSDKSetChTrigger()
        ulaSDKClearTrigger(m_LATrig)

        Dim iCh As Integer = 0
        ' iLevel is never assigned, so level 0 is passed. Channel 0 is set to trigger on any
        ' change.
        ret = ulaSDKSetChTrigger(m_LATrig, iLevel, iCh, LaSDK_Class.LA_TRIG_CHANGE, LaSDK_Class.TR_CONTINUE)

        ' This is 200 MHz in Hz; iFreqHi stays 0 because the rate is below the 4G range that field
        ' covers.
        m_LATrig.iFreq = 200000000
        m_LATrig.iFreqHi = 0
        ' Per the field's comment, 100 places the trigger at the far end, so the whole buffer is
        ' pretrigger.
        m_LATrig.iTrPos = 100
        m_LATrig.iFlag = LaSDK_Class.TR_PRETRIG

        'Call ulaSDKCapture()
        If (ulaSDKCapture(m_LATrig)) Then
            m_iStep = Run_Step.LA_Capturing
            Timer1.Start()
        End If
        EnableUIControl()
    End Sub

    Private Sub bnShutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnShutdown.Click
        If (ulaSDKClose()) Then
            m_iStep = Run_Step.LA_Not_Initialize
            lbModel.Text = "Demo"
        End If
        EnableUIControl()
    End Sub

    Private Sub bnSaveLaw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnSaveLaw.Click
        Dim objDlg As New SaveFileDialog

        objDlg.Title = "Save waveform to .LAW file..."
        objDlg.InitialDirectory = "C:\"
        objDlg.Filter = "LAW files (*.law)|*.law"
        objDlg.FilterIndex = 1
        objDlg.RestoreDirectory = True

        If (objDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ulaSDKSaveAsLawFile(objDlg.FileName)
        End If
    End Sub

    Private Sub bnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnStop.Click
        If (ulaSDKStopCapture()) Then
            m_iStep = Run_Step.LA_Standby
            Timer1.Stop()
        End If
        EnableUIControl()
    End Sub

    Private Sub bnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnClose.Click
        Me.Close()
    End Sub

    Private Sub EnableUIControl()
        bnInit.Enabled = (m_iStep = Run_Step.LA_Not_Initialize)
        bnCapture.Enabled = (m_iStep = Run_Step.LA_Standby)
        bnStop.Enabled = (m_iStep = Run_Step.LA_Capturing)
        bnShutdown.Enabled = (m_iStep = Run_Step.LA_Standby)
        bnSaveLaw.Enabled = m_fHasData
    End Sub

    Private Sub ReadDataFromLA()

        ' Bits 8 down to 0 give nine channels per sample word, matching the nine rows Form1_Paint
        ' draws.
        Dim ret As Boolean, iMSB As Integer = 8, iLSB As Integer = 0

        Dim iReadSize As Integer = ulaSDKGetSamplesNum() ' Get max sample
        Dim iStartPos As Integer = 0
        ' ReDim takes an upper bound, so the array holds iReadSize + 1 words.
        ReDim m_WaveData(iReadSize)

        ret = ulaSDKGetBusData(iMSB, iLSB, m_WaveData, iReadSize, iStartPos)

        If ret = True Then
            m_fHasData = True

            Me.Invalidate()
        End If

        ' The state returns to Standby even when the read fails, so Capture can be pressed again.
        m_iStep = Run_Step.LA_Standby
        EnableUIControl()


    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If (LaSDK_Class.ulaSDKIsCaptureReady()) Then
            ' The timer is stopped before reading, so a slow read cannot be re-entered by the next
            ' tick.
            Timer1.Stop()

            ReadDataFromLA()
        End If
    End Sub

    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The waveform is drawn on the form's own surface, so the panel's area is converted into
        ' form client coordinates.
        Dim rect As Rectangle = Me.RectangleToClient(panelWaveform.RectangleToScreen(panelWaveform.ClientRectangle))
        ' Two pixels are left for the border before the height is split into nine rows. For
        ' example, a height of 182 gives 180 / 9 = 20.
        Dim rowHeight As Integer = (rect.Height - 2) / 9, rowTop, yHigh, yLow As Integer
        ' There is one point per pixel column, 0 through rect.Width inclusive.
        Dim detectPoint(rect.Width) As Point

        'Draw the rectangle to e.Graphics
        e.Graphics.DrawRectangle(Pens.Gray, rect)

        If m_fHasData Then
            For i As Integer = 0 To 8
                ' With rect.Top 10 and rowHeight 20, row 2 gives rowTop 51, yHigh 52 and yLow 70.
                rowTop = rect.Top + 1 + rowHeight * i
                yHigh = rowTop + 1
                yLow = rowTop + rowHeight - 1
                For p As Integer = 0 To rect.Width
                    detectPoint(p).X = p + rect.Left

                    ' Bit i of each sample word is channel i, and column p shows sample p. A set
                    ' bit maps to yHigh near the row's top; a clear bit maps to yLow near its
                    ' bottom.
                    If ((m_WaveData(p) And (1 << i)) <> 0) Then
                        detectPoint(p).Y = yHigh
                    Else
                        detectPoint(p).Y = yLow
                    End If
                Next
                ' Joining consecutive points makes level changes appear as vertical steps.
                e.Graphics.DrawLines(Pens.Black, detectPoint)
            Next
        End If

    End Sub

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs whatever the current state is, so the device is released on exit.
        ulaSDKClose()
    End Sub

End Class
