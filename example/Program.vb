' The host's part, which PowerPoint and the VSTO runtime play in Office: starts the add-in, runs a
' show of a presentation made from the command line, prints what the add-in does to it, ends it.
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Module Program
    Function Main(ByVal args As String()) As Integer
        ' The run needs a file name, a run time in seconds and at least one slide timing; with
        ' fewer arguments it prints the usage and returns 2.
        If args.Length < 3 Then
            Console.WriteLine("usage: Example.exe <file name> <seconds to run> <slide timing in seconds | click>...")
            Return 2
        End If

        Dim app As New PowerPoint.Application
        Dim services As New ComponentModel.Design.ServiceContainer
        ' The add-in finds the Application through this service container, because
        ' AddInBase.GetHostItem asks the service provider for the type it is given.
        services.AddService(GetType(PowerPoint.Application), app)
        Dim addIn As New PPSlideShow.ThisAddIn(New Microsoft.Office.Tools.Factory, services)
        ' Load runs Initialize, InitializeDataBindings and FinishInitialization in that order, and
        ' it must come before Run so that whatever the add-in hooks to SlideShowBegin is in place
        ' when Run raises it.
        addIn.Load()

        Dim presentation As New PowerPoint.Presentation(app, args(0))
        ' Each argument from the third on adds one slide: "click" leaves it click-only, and any
        ' other text goes through CSng, so "2.5" gives a timed slide of 2.5 seconds.
        For Each timing As String In args.Skip(2)
            Dim transition As PowerPoint.SlideShowTransition = presentation.Slides.Add().SlideShowTransition
            If timing <> "click" Then
                transition.AdvanceOnTime = MsoTriState.msoTrue
                transition.AdvanceTime = CSng(timing)
            End If
        Next

        ' Run adds the window to SlideShowWindows and raises SlideShowBegin before it returns, so
        ' the line printed next already shows what the handlers set.
        Dim window As PowerPoint.SlideShowWindow = presentation.SlideShowSettings.Run()
        Console.WriteLine("PointerType: {0}, AdvanceMode: {1}, LoopUntilStopped: {2}", window.View.PointerType,
                          presentation.SlideShowSettings.AdvanceMode, presentation.SlideShowSettings.LoopUntilStopped)

        Dim clock As Stopwatch = Stopwatch.StartNew()
        Dim shownPosition, shownActivations As Integer
        ' The loop stops at the deadline, or earlier when the show has ended and its window has
        ' left SlideShowWindows.
        While clock.Elapsed.TotalSeconds < CDbl(args(1)) AndAlso app.SlideShowWindows.Count > 0
            ' The loop polls every 100 ms and prints only changes; shownPosition starts at 0, so
            ' slide 1 is printed on the first pass.
            If window.View.CurrentShowPosition <> shownPosition Then
                shownPosition = window.View.CurrentShowPosition
                Console.WriteLine("{0,3} s: slide {1}", Math.Floor(clock.Elapsed.TotalSeconds), shownPosition)
            End If
            If window.Activations <> shownActivations Then
                shownActivations = window.Activations
                Console.WriteLine("{0,3} s: show window activated", Math.Floor(clock.Elapsed.TotalSeconds))
            End If
            Threading.Thread.Sleep(100)
        End While

        ' Exit raises SlideShowEnd only if the window is still listed, so calling it after the
        ' show has ended does nothing.
        window.View.Exit()
        addIn.Unload()
        Console.WriteLine("Log file: " & IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                          My.Application.Info.CompanyName, My.Application.Info.Title, My.Application.Info.Version.ToString & ".log"))
        Return 0
    End Function
End Module
