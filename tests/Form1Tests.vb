Imports System.Reflection
Imports LA_VB2008_2015.LaSDK_Class

''' <summary>
''' Drives Form1 as a user would, through the analyzer stand-in (stubs/LASDK). The stand-in's state
''' lives in the one loaded library, and xunit runs the tests of one class one at a time.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xunit builds a new instance of this class for each test, so every test gets its own Form1
    ''' and its own empty temporary file for signal words, which Dispose deletes.
    ''' </summary>
    Private ReadOnly m_Form As New Form1()
    Private ReadOnly m_Signal As String = IO.Path.GetTempFileName()

    ''' <summary>
    ''' Environment variables are process-wide, so each test starts by clearing the analyzer id and
    ''' signal file a previous test may have set, and by shortening captures to 50 ms.
    ''' </summary>
    Public Sub New()
        Environment.SetEnvironmentVariable("LASDK_LA_ID", Nothing)
        Environment.SetEnvironmentVariable("LASDK_SIGNAL", Nothing)
        Environment.SetEnvironmentVariable("LASDK_CAPTURE_MS", "50")
        ' PerformClick does nothing on a control that cannot be selected, and a button is only
        ' selectable while its form is visible, so the form must be shown before any Press.
        m_Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Some tests close the form themselves, which disposes it, so it is closed only if that
        ' has not already happened.
        If Not m_Form.IsDisposed Then m_Form.Close()
        IO.File.Delete(m_Signal)
    End Sub

    Private Sub Press(name As String)
        ' A disabled button silently ignores PerformClick, so pressing it does not fail; tests
        ' catch that case through EnabledButtons.
        CType(m_Form.Controls(name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' The names of the enabled buttons, but Close, which always is.
    ''' </summary>
    Private Function EnabledButtons(Optional form As Form = Nothing) As String
        form = If(form, m_Form)
        ' The names keep this fixed order, so expected strings such as "bnCapture bnSaveLaw
        ' bnShutdown" follow it; with nothing enabled the result is an empty string.
        Return String.Join(" ", {"bnInit", "bnCapture", "bnStop", "bnSaveLaw", "bnShutdown"}.Where(Function(n) form.Controls(n).Enabled))
    End Function

    Private Function Model() As String
        Return m_Form.Controls("lbModel").Text
    End Function

    Private Sub CaptureSignal(ParamArray words() As String)
        IO.File.WriteAllLines(m_Signal, words)
        Environment.SetEnvironmentVariable("LASDK_SIGNAL", m_Signal)
        Press("bnInit")
        Press("bnCapture")
        ' After Capture starts, Stop must be the only enabled button.
        Assert.Equal("bnStop", EnabledButtons())
        Dim clock = Stopwatch.StartNew()
        ' The capture finishes through the form's own message loop, so messages are pumped here
        ' until Save LAW becomes enabled or 5 seconds pass; callers assert the outcome.
        While Not m_Form.Controls("bnSaveLaw").Enabled AndAlso clock.ElapsedMilliseconds < 5000
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Answers the next save dialog: types the file name, then presses Save or Cancel.
    ''' </summary>
    Private Sub AnswerSaveDialog(fileName As String, save As Boolean)
        ' The Windows Forms timer is started before the button that opens the dialog is pressed,
        ' and its ticks still run inside the modal dialog's message loop, while ShowDialog blocks
        ' the test.
        Dim poll As New Timer With {.Interval = 100}
        AddHandler poll.Tick, Sub()
                                  Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot m_Form)
                                  If dialog Is Nothing Then Return
                                  ' The timer stops before it acts, so it answers only one dialog.
                                  poll.Stop()
                                  dialog.ActiveControl.Text = fileName
                                  If save Then dialog.AcceptButton.PerformClick() Else dialog.CancelButton.PerformClick()
                              End Sub
        poll.Start()
    End Sub

    <Fact>
    Public Sub Start_OpensForm1WithOnlyInitialize()
        ' The form from the constructor is closed so that OpenForms(0) is the form the entry point
        ' creates.
        m_Form.Close()
        Dim opened As String = Nothing
        Dim poll As New Timer With {.Interval = 100}
        AddHandler poll.Tick, Sub()
                                  poll.Stop()
                                  Dim main = CType(Application.OpenForms(0), Form1)
                                  opened = main.Controls("lbModel").Text & ": " & EnabledButtons(main)
                                  main.Close()
                              End Sub
        poll.Start()
        ' The entry point blocks in its message loop until the tick closes the main form; only
        ' then does opened hold a value.
        GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        Assert.Equal("Demo: bnInit", opened)
    End Sub

    <Theory>
    <InlineData("11830", "TL2236B+", "bnCapture bnShutdown")>
    <InlineData("12345", "Demo", "bnCapture bnShutdown")>
    <InlineData("0", "Demo", "bnInit")>
    Public Sub Initialize_NamesTheAttachedModel(laId As String, expectedModel As String, expectedEnabled As String)
        Environment.SetEnvironmentVariable("LASDK_LA_ID", laId)
        Press("bnInit")
        Assert.Equal(expectedModel, Model())
        Assert.Equal(expectedEnabled, EnabledButtons())
    End Sub

    <Fact>
    Public Sub Capture_DrawsEachChannelOfTheSignalInItsRow()
        ' Channels 0, 2, 4, 6 and 8 high; 1, 3, 5 and 7 low.
        CaptureSignal("155")
        Assert.Equal("bnCapture bnSaveLaw bnShutdown", EnabledButtons())

        Dim image As New Bitmap(m_Form.ClientSize.Width, m_Form.ClientSize.Height)
        m_Form.DrawToBitmap(image, New Rectangle(Point.Empty, image.Size))
        Dim frame = m_Form.Controls("panelWaveform").Bounds
        Dim x = frame.Left + frame.Width \ 2, rowHeight = (frame.Height - 2) \ 9
        For ch As Integer = 0 To 8
            Dim rowTop = frame.Top + 1 + rowHeight * ch
            Dim lines = Enumerable.Range(rowTop, rowHeight).Where(Function(y) image.GetPixel(x, y).ToArgb() = Color.Black.ToArgb()).ToArray()
            ' For example, channel 2 reads bit 2 of &H155, which is 1, so its line sits one pixel
            ' below the row top; channel 1 reads 0, so its line lies on the row's last pixel.
            Dim expected = If(((&H155 >> ch) And 1) = 1, rowTop + 1, rowTop + rowHeight - 1)
            Assert.Equal({expected}, lines)
        Next
    End Sub

    <Fact>
    Public Sub Stop_EndsALongCaptureAndItsPolling()
        ' A ten-minute capture is still running when Stop is pressed, so the test shows that Stop
        ' itself ends it.
        Environment.SetEnvironmentVariable("LASDK_CAPTURE_MS", "600000")
        Press("bnInit")
        Press("bnCapture")
        Press("bnStop")
        Assert.Equal("bnCapture bnShutdown", EnabledButtons())
        ' Timer1 is reached through reflection as a non-public instance property; once it is
        ' disabled, no polling continues after Stop.
        Dim timer1 = CType(GetType(Form1).GetProperty("Timer1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_Form), Timer)
        Assert.False(timer1.Enabled)
    End Sub

    <Fact>
    Public Sub SaveLawFile_WritesTheCaptureToTheChosenFileOnlyOnSave()
        CaptureSignal("1", "1FF", "A")
        Dim law = m_Signal & ".law"

        AnswerSaveDialog(law, False)
        Press("bnSaveLaw")
        ' Cancel must write no file.
        Assert.False(IO.File.Exists(law))

        AnswerSaveDialog(law, True)
        Press("bnSaveLaw")
        Dim lines = IO.File.ReadAllLines(law)
        IO.File.Delete(law)
        ' Mode 503, 200 MHz, 1600 mV, the maximum sample count, then the signal repeated.
        Assert.Equal("503 200000000 1600 65536", lines(1))
        ' The three words fill 65536 samples by repeating, so the fourth sample is the first word
        ' again.
        Assert.Equal({"1", "1FF", "A", "1"}, lines.Skip(2).Take(4))
        Assert.Equal(2 + 65536, lines.Length)
    End Sub

    <Fact>
    Public Sub Shutdown_ReturnsToDemo()
        Press("bnInit")
        Press("bnShutdown")
        Assert.Equal("Demo", Model())
        Assert.Equal("bnInit", EnabledButtons())
    End Sub

    <Fact>
    Public Sub Close_ReleasesTheAnalyzerMidCapture()
        Environment.SetEnvironmentVariable("LASDK_CAPTURE_MS", "600000")
        Press("bnInit")
        Press("bnCapture")
        Press("bnClose")
        Assert.True(m_Form.IsDisposed)
        ' Closing the form must already have released the analyzer, so closing the SDK again
        ' returns False.
        Assert.False(ulaSDKClose())
    End Sub

End Class
