Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' One ThisAddIn, started as the example starts it, serves every test: Globals can be set once per
''' process. Each test begins its own show, so the add-in's 5-second timer starts afresh with it.
''' </summary>
Public Class AddInTests
    Implements IDisposable

    ''' <summary>
    ''' App must be declared above AddIn: shared fields initialize in order, and StartAddIn puts App
    ''' into the services.
    ''' </summary>
    Private Shared ReadOnly App As New PowerPoint.Application
    Private Shared ReadOnly AddIn As PPSlideShow.ThisAddIn = StartAddIn()
    ''' <summary>
    ''' xUnit creates a new instance for each test, so this holds only that test's show, which
    ''' Dispose ends.
    ''' </summary>
    Private _window As PowerPoint.SlideShowWindow

    Private Shared Function StartAddIn() As PPSlideShow.ThisAddIn
        Dim services As New ComponentModel.Design.ServiceContainer
        services.AddService(GetType(PowerPoint.Application), App)
        Dim started As New PPSlideShow.ThisAddIn(New Microsoft.Office.Tools.Factory, services)
        started.Load()
        Return started
    End Function

    ''' <summary>
    ''' My.Settings is shared by every test and some tests change it, so each test starts from these
    ''' values; the pointer test relies on ArrowSettings 0.
    ''' </summary>
    Public Sub New()
        PPSlideShow.My.Settings.ArrowSettings = 0
        PPSlideShow.My.Settings.BringToFront = True
        PPSlideShow.My.Settings.KeepRunning = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ending the show raises SlideShowEnd, so no show from this test is still running when the
        ' next one starts.
        If _window IsNot Nothing Then _window.View.Exit()
    End Sub

    ''' <summary>Runs a show of one slide per timing, Nothing for a click-only slide.</summary>
    Private Function RunShow(ByVal ParamArray timings As Single?()) As PowerPoint.SlideShowWindow
        ' A unique name lets a log line be matched to this presentation's FullName.
        Dim presentation As New PowerPoint.Presentation(App, Guid.NewGuid().ToString("N") & ".pptx")
        For Each timing As Single? In timings
            Dim transition As PowerPoint.SlideShowTransition = presentation.Slides.Add().SlideShowTransition
            If timing.HasValue Then
                transition.AdvanceOnTime = MsoTriState.msoTrue
                transition.AdvanceTime = timing.Value
            End If
        Next
        ' Tests that run two shows, such as the KeepRunning and BringToFront tests, rely on this
        ' to end the first show before the second begins.
        If _window IsNot Nothing Then _window.View.Exit()
        _window = presentation.SlideShowSettings.Run()
        Return _window
    End Function

    Private Shared Function LogPath(ByVal companyName As String, ByVal title As String, ByVal version As String) As String
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), companyName, title, version & ".log")
    End Function

    Private Shared Function ReadLog(ByVal path As String) As String
        ' FileShare.ReadWrite lets the read succeed even while another thread has the log open for
        ' appending.
        Using reader As New IO.StreamReader(New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub Start_HostCallConnectsTheShowEvents()
        Dim window As PowerPoint.SlideShowWindow = RunShow(2)

        ' Under the test host there is no entry assembly, so the add-in's My.Application.Info describes its own.
        Dim info As New ApplicationServices.AssemblyInfo(GetType(PPSlideShow.ThisAddIn).Assembly)
        Dim log As String = ReadLog(LogPath(info.CompanyName, info.Title, info.Version.ToString))
        Assert.Contains("SlideShowBegin " & window.Presentation.FullName, log)
    End Sub

    <Fact>
    Public Sub ShowBegins_KeepRunningSwitchesToTimingsAndLoop_OnlyWhenSet()
        Dim settings As PowerPoint.SlideShowSettings = RunShow(2).Presentation.SlideShowSettings
        Assert.Equal(PowerPoint.PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings, settings.AdvanceMode)
        Assert.Equal(MsoTriState.msoTrue, settings.LoopUntilStopped)

        PPSlideShow.My.Settings.KeepRunning = False
        settings = RunShow(2).Presentation.SlideShowSettings
        Assert.Equal(PowerPoint.PpSlideShowAdvanceMode.ppSlideShowManualAdvance, settings.AdvanceMode)
        Assert.Equal(MsoTriState.msoFalse, settings.LoopUntilStopped)
    End Sub

    <Fact>
    Public Sub ShowBegins_ArrowSettingsSetEachItsOwnPointer()
        ' The list is indexed by setting (0 None, 1 AutoArrow, 2 Arrow, 3 AlwaysHidden) and does
        ' not follow the enum values, so a plain cast of the setting would fail.
        Dim expected As PowerPoint.PpSlideShowPointerType() = {
            PowerPoint.PpSlideShowPointerType.ppSlideShowPointerNone,
            PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAutoArrow,
            PowerPoint.PpSlideShowPointerType.ppSlideShowPointerArrow,
            PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden}
        For setting As Integer = 0 To 3
            PPSlideShow.My.Settings.ArrowSettings = setting
            Assert.Equal(expected(setting), RunShow(2).View.PointerType)
        Next
    End Sub

    <Fact>
    Public Sub Watchdog_PushesTimedSlideOnOnlyOnceOverrunByMoreThanFiveSeconds()
        ' Slide 1 is timed at 0 s and slide 2 is click-only. A show here never advances by itself,
        ' so reaching position 2 can only come from the add-in calling Next.
        Dim window As PowerPoint.SlideShowWindow = RunShow(0, Nothing)
        Dim clock As Stopwatch = Stopwatch.StartNew()
        While window.View.CurrentShowPosition = 1 AndAlso clock.Elapsed.TotalSeconds < 12
            Threading.Thread.Sleep(100)
        End While

        Assert.Equal(2, window.View.CurrentShowPosition)
        ' With a timing of 0 s, an overrun of more than five seconds means the push should not
        ' come before SlideElapsedTime reaches 6.
        Assert.True(clock.Elapsed.TotalSeconds > 6, "pushed on after " & clock.Elapsed.TotalSeconds & " s")
    End Sub

    <Fact>
    Public Sub Watchdog_LeavesClickOnlySlide()
        Dim window As PowerPoint.SlideShowWindow = RunShow(Nothing, 0)
        ' 10.5 s spans two ticks of the 5-second timer.
        Threading.Thread.Sleep(10500)

        Assert.Equal(1, window.View.CurrentShowPosition)
    End Sub

    <Fact>
    Public Sub Watchdog_ChecksTheSlideOnShow_NotTheHiddenOneAtItsIndex()
        ' Among all slides, index 1 is the hidden timed one. View.Slide instead gives the
        ' click-only slide at position 1 of the shown slides, so the position should stay at 1.
        Dim presentation As New PowerPoint.Presentation(App, "hidden.pptx")
        Dim hidden As PowerPoint.SlideShowTransition = presentation.Slides.Add().SlideShowTransition
        hidden.Hidden = MsoTriState.msoTrue
        hidden.AdvanceOnTime = MsoTriState.msoTrue
        presentation.Slides.Add()
        presentation.Slides.Add()
        ' The show is assigned to _window directly so that Dispose ends it.
        _window = presentation.SlideShowSettings.Run()
        Threading.Thread.Sleep(10500)

        Assert.Equal(1, _window.View.CurrentShowPosition)
    End Sub

    <Fact>
    Public Sub Watchdog_PushesNothingWithKeepRunningOff()
        ' The setting is cleared before the show begins, so SlideShowBegin sees it off.
        PPSlideShow.My.Settings.KeepRunning = False
        Dim window As PowerPoint.SlideShowWindow = RunShow(0, 0)
        Threading.Thread.Sleep(10500)

        Assert.Equal(1, window.View.CurrentShowPosition)
    End Sub

    <Fact>
    Public Sub BringToFront_ActivatesShowWindow_OnlyWhenSet()
        ' A 60-second timing rules out any push, and the 6 s sleep covers at least one timer tick.
        Dim window As PowerPoint.SlideShowWindow = RunShow(60)
        Threading.Thread.Sleep(6000)
        Assert.True(window.Activations > 0)

        PPSlideShow.My.Settings.BringToFront = False
        ' The new window starts with an Activations count of 0.
        window = RunShow(60)
        Threading.Thread.Sleep(6000)
        Assert.Equal(0, window.Activations)
    End Sub

    <Fact>
    Public Sub ShowEnds_TimerNoLongerPushesTheShow()
        Dim window As PowerPoint.SlideShowWindow = RunShow(0, 0)
        ' Next would still move an ended view, so any later push by the timer would show up as
        ' position 2.
        window.View.Exit()
        Threading.Thread.Sleep(10500)

        Assert.Equal(1, window.View.CurrentShowPosition)
    End Sub

    <Fact>
    Public Sub Shutdown_RaisesShutdown()
        Dim raised As Boolean
        Dim handler As EventHandler = Sub() raised = True
        AddHandler AddIn.Shutdown, handler
        AddIn.Unload()
        ' The handler is removed so that it does not outlive this test on the shared add-in.
        RemoveHandler AddIn.Shutdown, handler

        Assert.True(raised)
    End Sub

    <Fact>
    Public Sub Logging_AppendsWholeTimeStampedLinesFromConcurrentThreads()
        ' A separate company and title keep this log apart from the add-in's, and deleting it
        ' first makes the count exactly 200.
        Dim path As String = LogPath("PPSlideShowTests", "Logging", "1.0")
        If IO.File.Exists(path) Then IO.File.Delete(path)
        Dim logging As New PPSlideShow.Logging("PPSlideShowTests", "Logging", "1.0")
        Parallel.For(0, 200, Sub(i) logging.LogMessageToFile("line " & i))

        ' RemoveEmptyEntries drops the empty piece after the final newline.
        Dim lines As String() = ReadLog(path).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(200, lines.Length)
        ' Each line must be a whole "yyyy-MM-dd HH:mm:ss message" entry, which shows that no two
        ' writes interleaved.
        Assert.All(lines, Sub(line) Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d line \d+$", line))
    End Sub
End Class
