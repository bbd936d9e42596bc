' Keeps a PowerPoint slide show running unattended and in front. When a show begins,
' Application_SlideShowBegin stores its window in _CurrentSlideShow and applies the chosen
' pointer. If KeepRunning is set, it also forces slide timings and looping, and then it starts a
' five-second repeating timer. Each tick advances a timed slide that has overrun its advance time
' by more than five seconds and, if BringToFront is set, raises a PowerPoint window and activates
' a slide-show window. SlideShowEnd clears the stored window and disposes the timer, so the next
' show starts a fresh one, while Globals and My.Settings supply the single add-in instance, the
' factory and the three per-user settings that steer this.
Imports System.Configuration
Imports System.Diagnostics
Imports System.Threading
Imports System.Timers
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0), _
 Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public NotInheritable Class ThisAddIn
    Inherits Global.Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Set on SlideShowBegin and cleared on SlideShowEnd; the timer handler reads it on each tick
    ''' and skips both the overrun check and the bring-to-front step while it is Nothing.
    ''' </summary>
    Private _CurrentSlideShow As PowerPoint.SlideShowWindow
    ''' <summary>
    ''' Created only when Nothing and reset to Nothing on SlideShowEnd, so this add-in runs at most
    ''' one timer at a time; because the field is WithEvents, assigning a new instance attaches the
    ''' Elapsed handler to it.
    ''' </summary>
    Private WithEvents _tmrCheck As Timers.Timer
    ''' <summary>
    ''' Created in the constructor, which runs before Initialize assigns Application, so the logger
    ''' exists before any SlideShowBegin, SlideShowEnd or timer event can reach the handlers below.
    ''' </summary>
    Private _logging As Logging

    Private Sub ThisAddIn_Startup() Handles Me.Startup
    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
    End Sub

    Private Sub Application_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow) Handles Application.SlideShowBegin
        ' A failure is logged, and the later steps are skipped, but the timer still starts.
        Try
            _logging.LogMessageToFile("SlideShowBegin " & Wn.Presentation.FullName)
            _CurrentSlideShow = Wn

            ' Only the values 1, 2 and 3 change the pointer; 0 (the default), negative values and
            ' anything above 3 leave whatever pointer the show already uses.
            If My.Settings.ArrowSettings > 0 Then
                Select Case My.Settings.ArrowSettings
                    Case 1
                        Wn.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAutoArrow
                        _logging.LogMessageToFile("PointerType (1) " & Wn.View.PointerType.ToString)
                    Case 2
                        Wn.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerArrow
                        _logging.LogMessageToFile("PointerType (2) " & Wn.View.PointerType.ToString)
                    Case 3
                        Wn.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden
                        _logging.LogMessageToFile("PointerType (3) " & Wn.View.PointerType.ToString)
                End Select
            End If

            ' Forcing slide timings and endless looping is what lets the timer's overrun check
            ' keep an unattended show cycling; each property is written only when its value
            ' differs.
            If My.Settings.KeepRunning = True Then
                If Wn.Presentation.SlideShowSettings.AdvanceMode <> PowerPoint.PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings Then
                    Wn.Presentation.SlideShowSettings.AdvanceMode = PowerPoint.PpSlideShowAdvanceMode.ppSlideShowUseSlideTimings
                End If

                If Wn.Presentation.SlideShowSettings.LoopUntilStopped <> MsoTriState.msoTrue Then
                    Wn.Presentation.SlideShowSettings.LoopUntilStopped = MsoTriState.msoTrue
                End If
            End If
        Catch ex As Exception
            _logging.LogMessageToFile("SlideShowBegin error: " & ex.Message)
        Finally
            ' The guard stops a show that begins while another is running from starting a second
            ' timer; with a 5000 ms interval and AutoReset, Elapsed fires every five seconds until
            ' SlideShowEnd stops it.
            If _tmrCheck Is Nothing Then
                _tmrCheck = New Timers.Timer(5000)
                _tmrCheck.AutoReset = True
                _tmrCheck.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The handler does not look at Pres, so the end of any presentation's show clears the stored
    ''' window and stops the timer; exceptions here are swallowed without being logged.
    ''' </summary>
    Private Sub Application_SlideShowEnd(ByVal Pres As PowerPoint.Presentation) Handles Application.SlideShowEnd
        Try
            _logging.LogMessageToFile("SlideShowEnd ")

            _CurrentSlideShow = Nothing

            If _tmrCheck IsNot Nothing Then
                _tmrCheck.Stop()
                _tmrCheck.Dispose()
                _tmrCheck = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' System.Timers.Timer without a SynchronizingObject raises Elapsed on a thread-pool thread, so
    ''' this runs off PowerPoint's own thread; any exception is logged and the next tick simply
    ''' tries again.
    ''' </summary>
    Private Sub _tmrCheck_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _tmrCheck.Elapsed
        Try
            If My.Settings.KeepRunning = True Then
                If _CurrentSlideShow IsNot Nothing Then
                    ' CurrentShowPosition counts only the slides on show, so it differs from the
                    ' slide index past hidden slides or in a custom show. The view gives the slide.
                    Dim currentShowPosition As Integer = _CurrentSlideShow.View.CurrentShowPosition

                    Dim currentSlide As PowerPoint.Slide = _CurrentSlideShow.View.Slide

                    If currentSlide IsNot Nothing Then
                        ' These five values are logged on every tick while KeepRunning is set and
                        ' a slide is showing, so the log grows by five lines every five seconds.
                        _logging.LogMessageToFile("CurrentSlide: " & currentShowPosition)
                        _logging.LogMessageToFile("SlideElapsedTime: " & _CurrentSlideShow.View.SlideElapsedTime)
                        _logging.LogMessageToFile("AdvanceOnClick: " & currentSlide.SlideShowTransition.AdvanceOnClick.ToString)
                        _logging.LogMessageToFile("AdvanceOnTime: " & currentSlide.SlideShowTransition.AdvanceOnTime.ToString)
                        _logging.LogMessageToFile("AdvanceTime: " & currentSlide.SlideShowTransition.AdvanceTime)

                        ' Only slides with a timed advance are checked, and any AdvanceOnTime
                        ' other than msoFalse counts. With AdvanceTime 10, Next is called on the
                        ' first tick after more than 15 seconds have elapsed, which can be close
                        ' to 20 seconds given the five-second tick. Slides that advance by click
                        ' only are never pushed.
                        If currentSlide.SlideShowTransition.AdvanceOnTime <> MsoTriState.msoFalse Then
                            If _CurrentSlideShow.View.SlideElapsedTime > (currentSlide.SlideShowTransition.AdvanceTime + 5) Then
                                _logging.LogMessageToFile("overtime!")

                                _CurrentSlideShow.View.Next()
                            End If
                        End If
                    End If
                End If
            End If

            ' Runs whether or not KeepRunning is set; only the file name, without its folder, is
            ' passed on because SlideShowBringToFront matches it against window titles.
            If My.Settings.BringToFront = True Then
                If _CurrentSlideShow IsNot Nothing Then
                    Dim presname As String = IO.Path.GetFileName(_CurrentSlideShow.Presentation.FullName)
                    SlideShowBringToFront(presname)
                End If
            End If
        Catch ex As Exception
            _logging.LogMessageToFile("_tmrCheck_Elapsed error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Raises a PowerPoint window whose title mentions the presentation, then activates a
    ''' slide-show window through the object model. The second half runs even when no process
    ''' matched. Each inner failure is logged, and the outer catch drops everything else silently.
    ''' </summary>
    Private Sub SlideShowBringToFront(ByVal name As String)
        Try
            Dim foundprocess As Boolean = False

            ' Only processes that have a window title and one of the listed process names are
            ' examined.
            For Each proc As Process In Process.GetProcesses()
                If proc.MainWindowTitle.Length > 0 Then
                    If proc.ProcessName = "POWERPNT" Or proc.ProcessName = "POWERPNT.EXE" Or proc.ProcessName = "PPTVIEW" Or proc.ProcessName = "PPTVIEW.EXE" Then
                        ' The four-letter extensions are stripped before ".ppt" and ".pps", so
                        ' "deck.pptm" becomes "deck" rather than "deckm".
                        Dim nameWithoutExtension As String = name.Replace(".pptx", "").Replace(".ppsx", "").Replace(".pptm", "").Replace(".ppsm", "").Replace(".ppt", "").Replace(".pps", "")

                        ' Three tests in order: the bracketed full name, e.g. "[deck.pptx]"; for a
                        ' name carrying a PowerPoint extension, the bracketed stem "[deck]";
                        ' otherwise the bare name anywhere in the title.
                        If proc.MainWindowTitle.Contains("[" & name & "]") Then
                            foundprocess = True
                        ElseIf name.Contains(".ppt") Or name.Contains(".pps") Or name.Contains(".pptx") Or name.Contains(".ppsx") Or name.Contains(".pptm") Or name.Contains(".ppsm") Then
                            If proc.MainWindowTitle.Contains("[" & nameWithoutExtension & "]") Then
                                foundprocess = True
                            End If
                        Else
                            If proc.MainWindowTitle.Contains(name) Then
                                foundprocess = True
                            ElseIf (name.Contains(".ppt") Or name.Contains(".pps") Or name.Contains(".pptx") Or name.Contains(".ppsx") Or name.Contains(".pptm") Or name.Contains(".ppsm")) AndAlso proc.MainWindowTitle.Contains(nameWithoutExtension) Then
                                foundprocess = True
                            End If
                        End If

                        ' foundprocess is not reset per process, so once one title matches, each
                        ' later listed process with a title is also tried until one yields a
                        ' positive handle.
                        If foundprocess Then
                            Try
                                _logging.LogMessageToFile("Bring to front process named " & proc.ProcessName)

                                Call FindWindow(Nothing, proc.MainWindowTitle)
                                ' MainWindowHandle is zero when the process has no main window,
                                ' and the check below skips that case; ToInt32 narrows the handle
                                ' to the Integer that the SetForegroundWindow declaration takes.
                                Dim windowHandle As Integer = proc.MainWindowHandle.ToInt32

                                If windowHandle > 0 Then
                                    _logging.LogMessageToFile("Bring to front process named " & proc.ProcessName & " completed.")

                                    SetForegroundWindow(windowHandle)
                                    ' Stops scanning at the first window that was raised.
                                    Exit For
                                End If
                            Catch ex As Exception
                                _logging.LogMessageToFile("Bring to front process named " & proc.ProcessName & " failed: " & ex.Message)
                            End Try
                        End If
                    End If
                End If
            Next

            ' Reached whether or not a process window was raised, and uses the add-in's
            ' Application read back through Globals.
            Dim myApp As PowerPoint.Application = Globals.ThisAddIn.Application

            If myApp IsNot Nothing Then
                Dim count As Integer = myApp.SlideShowWindows.Count

                ' The collection is 1-based. Exit For in both the Try and the Catch ends the loop
                ' after its first pass, so only SlideShowWindows(1) is activated; when there are
                ' no slide-show windows, count is 0 and the body never runs.
                For i As Integer = 1 To count
                    Try
                        If myApp.SlideShowWindows.Count > 0 Then
                            Dim presFullName As String = myApp.SlideShowWindows(i).Presentation.FullName

                            _logging.LogMessageToFile("Activate slideshow presentation " & presFullName)
                            myApp.SlideShowWindows(i).Activate()
                        End If

                        Exit For
                    Catch ex As Exception
                        ' Reading the name again can itself throw; such an exception escapes to
                        ' the outer catch and is dropped.
                        Dim presFullName As String = myApp.SlideShowWindows(i).Presentation.FullName

                        _logging.LogMessageToFile("Activate slideshow presentation " & presFullName & " failed: " & ex.Message)
                        Exit For
                    End Try
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' FindWindowA is the ANSI entry point; both declarations pass and return window handles as
    ''' 32-bit Integer.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As Integer) As Integer

#Region "VSTO generated code"

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Factory, ByVal serviceProvider As System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        ' Built from the assembly's company name, title and version string.
        _logging = New Logging(My.Application.Info.CompanyName, My.Application.Info.Title, My.Application.Info.Version.ToString)
        ' Factory is write-once, so a second add-in instance constructed while the first is set
        ' would throw NotSupportedException here.
        Globals.Factory = factory
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Overrides Sub Initialize()
        MyBase.Initialize()
        ' Assigning the WithEvents Application field is what connects the SlideShowBegin and
        ' SlideShowEnd handlers above to this host's events.
        Me.Application = Me.GetHostItem(Of Global.Microsoft.Office.Interop.PowerPoint.Application)(GetType(Global.Microsoft.Office.Interop.PowerPoint.Application), "Application")
        ' Write-once; SlideShowBringToFront later reads Application back through this reference.
        Globals.ThisAddIn = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        ' Cached data is filled before controls and components are created.
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Overrides Sub FinishInitialization()
        ' Raises Startup, which reaches the empty ThisAddIn_Startup handler.
        Me.OnStartup()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overloads Overrides Sub InitializeDataBindings()
        ' Initialization is bracketed in nested order: the add-in opens first and closes last,
        ' around the task-pane collection.
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeCachedData()
        ' Cached data is filled only when a data host exists and its cache is ready; otherwise
        ' members keep their defaults.
        If (Not (Me.DataHost) Is Nothing) AndAlso Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BindToData()
    End Sub

    ''' <summary>
    ''' This helper and the similar ones below forward to DataHost with this add-in as owner and,
    ''' unlike InitializeCachedData, do not test DataHost for Nothing first.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BeginInitialization()
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub EndInitialization()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeControls()
        ' The task-pane collection is created here with no owner control and is disposed in
        ' OnShutdown.
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeComponents()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    Friend WithEvents CustomTaskPanes As Global.Microsoft.Office.Tools.CustomTaskPaneCollection

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")> _
    Friend WithEvents Application As Global.Microsoft.Office.Interop.PowerPoint.Application

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub OnShutdown()
        ' Task panes are disposed before the base shutdown runs.
        CType(Me.CustomTaskPanes, Global.System.IDisposable).Dispose()
        MyBase.OnShutdown()
    End Sub

#End Region
End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")> _
Friend NotInheritable Class Globals
    Private Sub New()
        MyBase.New()
    End Sub

    Private Shared _ThisAddIn As ThisAddIn
    Private Shared _factory As Global.Microsoft.Office.Tools.Factory
    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    ''' <summary>
    ''' Write-once: the first assignment sticks and any later one throws NotSupportedException, so
    ''' the add-in instance cannot be replaced.
    ''' </summary>
    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            If (_ThisAddIn Is Nothing) Then
                _ThisAddIn = value
            Else
                Throw New System.NotSupportedException
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Global.Microsoft.Office.Tools.Factory)
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New System.NotSupportedException
            End If
        End Set
    End Property

    ''' <summary>
    ''' Created lazily on first read from the factory, so Factory must be set before Ribbons is
    ''' read; otherwise GetRibbonFactory is called on Nothing and throws.
    ''' </summary>
    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If _ThisRibbonCollection Is Nothing Then
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property

End Class

Namespace My
<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    ''' <summary>
    ''' The synchronized wrapper makes the single instance thread-safe, which matters because the
    ''' timer handler reads settings from a thread-pool thread while the slide-show handlers read
    ''' them on PowerPoint's thread.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

    Public Shared ReadOnly Property [Default]() As MySettings
        Get

#If _MyType = "WindowsForms" Then
                   ' Double-checked lock: the outer test avoids locking on every read, and the
                   ' inner one stops two threads from adding the Shutdown handler twice. This code
                   ' is compiled only when _MyType is WindowsForms.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
            Return defaultInstance
        End Get
    End Property

    ''' <summary>
    ''' Default 0 leaves the pointer alone at show start; 1, 2 and 3 select the auto arrow, the
    ''' arrow and always hidden.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.System.Configuration.DefaultSettingValueAttribute("0")>
    Public Property ArrowSettings() As Integer
        Get
            Return CType(Me("ArrowSettings"), Integer)
        End Get
        Set(value As Integer)
            Me("ArrowSettings") = value
        End Set
    End Property

    ''' <summary>
    ''' Default True: each timer tick tries to bring the running show's window to the front.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.System.Configuration.DefaultSettingValueAttribute("True")>
    Public Property BringToFront() As Boolean
        Get
            Return CType(Me("BringToFront"), Boolean)
        End Get
        Set(value As Boolean)
            Me("BringToFront") = value
        End Set
    End Property

    ''' <summary>
    ''' Default True: slide timings and looping are forced at show start, and overrunning timed
    ''' slides are advanced.
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.System.Configuration.DefaultSettingValueAttribute("True")>
    Public Property KeepRunning() As Boolean
        Get
            Return CType(Me("KeepRunning"), Boolean)
        End Get
        Set(value As Boolean)
            Me("KeepRunning") = value
        End Set
    End Property

End Class

<Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Friend Module MySettingsProperty

    ''' <summary>
    ''' HideModuleName lets this be written as My.Settings; it returns MySettings.Default, the
    ''' single synchronized instance.
    ''' </summary>
    <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
    Friend ReadOnly Property Settings() As Global.PPSlideShow.My.MySettings
        Get
            Return Global.PPSlideShow.My.MySettings.Default
        End Get
    End Property
End Module
End Namespace
