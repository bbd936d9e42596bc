' Stand-in for PowerPoint's object model and Office's core types, which this machine lacks: only
' the members that the add-in and its host's part call. A show never advances on slide timings by
' itself; it stands where its timings stalled until View.Next() or View.Exit() is called.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum
End Namespace

Namespace Microsoft.Office.Interop.PowerPoint
    Public Enum PpSlideShowPointerType
        ppSlideShowPointerNone = 0
        ppSlideShowPointerArrow = 1
        ppSlideShowPointerAlwaysHidden = 3
        ppSlideShowPointerAutoArrow = 4
    End Enum

    Public Enum PpSlideShowAdvanceMode
        ppSlideShowManualAdvance = 1
        ppSlideShowUseSlideTimings = 2
    End Enum

    Public Class Application
        Public Event SlideShowBegin(ByVal Wn As SlideShowWindow)
        Public Event SlideShowEnd(ByVal Pres As Presentation)

        Public ReadOnly Property SlideShowWindows As New SlideShowWindows

        Friend Sub OnSlideShowBegin(ByVal Wn As SlideShowWindow)
            RaiseEvent SlideShowBegin(Wn)
        End Sub

        Friend Sub OnSlideShowEnd(ByVal Pres As Presentation)
            RaiseEvent SlideShowEnd(Pres)
        End Sub
    End Class

    Public Class SlideShowWindows
        Private ReadOnly _windows As New List(Of SlideShowWindow)

        Public ReadOnly Property Count As Integer
            Get
                SyncLock _windows
                    Return _windows.Count
                End SyncLock
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SlideShowWindow
            Get
                SyncLock _windows
                    Return _windows(index - 1)
                End SyncLock
            End Get
        End Property

        Friend Sub Add(ByVal window As SlideShowWindow)
            SyncLock _windows
                _windows.Add(window)
            End SyncLock
        End Sub

        Friend Function Remove(ByVal window As SlideShowWindow) As Boolean
            SyncLock _windows
                Return _windows.Remove(window)
            End SyncLock
        End Function
    End Class

    ''' <summary>The host's part makes a presentation with New and fills it through Slides.Add().</summary>
    Public Class Presentation
        Friend ReadOnly Application As Application

        Public Sub New(ByVal application As Application, ByVal fullName As String)
            Me.Application = application
            Me.FullName = fullName
            SlideShowSettings = New SlideShowSettings(Me)
        End Sub

        Public ReadOnly Property FullName As String
        Public ReadOnly Property SlideShowSettings As SlideShowSettings
        Public ReadOnly Property Slides As New Slides
    End Class

    Public Class SlideShowSettings
        Private ReadOnly _presentation As Presentation

        Friend Sub New(ByVal presentation As Presentation)
            _presentation = presentation
        End Sub

        Public Property AdvanceMode As PpSlideShowAdvanceMode = PpSlideShowAdvanceMode.ppSlideShowManualAdvance
        Public Property LoopUntilStopped As MsoTriState = MsoTriState.msoFalse

        ''' <summary>Starts a show: its window joins Application.SlideShowWindows, then SlideShowBegin is raised.</summary>
        Public Function Run() As SlideShowWindow
            Dim window As New SlideShowWindow(_presentation)
            _presentation.Application.SlideShowWindows.Add(window)
            _presentation.Application.OnSlideShowBegin(window)
            Return window
        End Function
    End Class

    Public Class Slides
        Private ReadOnly _slides As New List(Of Slide)

        ''' <summary>The slides that a show runs through, in order: all but the hidden ones.</summary>
        Friend Function Shown() As List(Of Slide)
            SyncLock _slides
                Return _slides.FindAll(Function(slide) slide.SlideShowTransition.Hidden <> MsoTriState.msoTrue)
            End SyncLock
        End Function

        ''' <summary>Appends a slide that advances on click only, until its transition is set.</summary>
        Public Function Add() As Slide
            Dim slide As New Slide
            SyncLock _slides
                _slides.Add(slide)
            End SyncLock
            Return slide
        End Function
    End Class

    Public Class Slide
        Public ReadOnly Property SlideShowTransition As New SlideShowTransition
    End Class

    Public Class SlideShowTransition
        Public ReadOnly Property AdvanceOnClick As MsoTriState = MsoTriState.msoTrue
        Public Property AdvanceOnTime As MsoTriState = MsoTriState.msoFalse
        Public Property AdvanceTime As Single
        Public Property Hidden As MsoTriState = MsoTriState.msoFalse
    End Class

    Public Class SlideShowWindow
        Private _activations As Integer

        Friend Sub New(ByVal presentation As Presentation)
            Me.Presentation = presentation
            View = New SlideShowView(Me)
        End Sub

        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property View As SlideShowView

        Public Sub Activate()
            Threading.Interlocked.Increment(_activations)
        End Sub

        ''' <summary>How often Activate() was called: the mark that the host's part reads.</summary>
        Public ReadOnly Property Activations As Integer
            Get
                Return Threading.Volatile.Read(_activations)
            End Get
        End Property
    End Class

    Public Class SlideShowView
        Private ReadOnly _window As SlideShowWindow
        Private ReadOnly _lock As New Object
        Private _position As Integer = 1
        Private _slideStart As DateTime = DateTime.UtcNow

        Friend Sub New(ByVal window As SlideShowWindow)
            _window = window
        End Sub

        Public Property PointerType As PpSlideShowPointerType

        Public ReadOnly Property CurrentShowPosition As Integer
            Get
                SyncLock _lock
                    Return _position
                End SyncLock
            End Get
        End Property

        ''' <summary>The slide on show: the one at CurrentShowPosition among the slides that aren't hidden.</summary>
        Public ReadOnly Property Slide As Slide
            Get
                SyncLock _lock
                    Return _window.Presentation.Slides.Shown()(_position - 1)
                End SyncLock
            End Get
        End Property

        ''' <summary>Whole seconds since the current slide came up.</summary>
        Public ReadOnly Property SlideElapsedTime As Integer
            Get
                SyncLock _lock
                    Return CInt(Math.Floor((DateTime.UtcNow - _slideStart).TotalSeconds))
                End SyncLock
            End Get
        End Property

        ''' <summary>Goes to the next slide; after the last one back to the first when the show loops, else the show ends.</summary>
        Public Sub [Next]()
            Dim presentation As Presentation = _window.Presentation
            Dim ended As Boolean
            SyncLock _lock
                If _position < presentation.Slides.Shown().Count Then
                    _position += 1
                ElseIf presentation.SlideShowSettings.LoopUntilStopped = MsoTriState.msoTrue Then
                    _position = 1
                Else
                    ended = True
                End If
                _slideStart = DateTime.UtcNow
            End SyncLock
            If ended Then [Exit]()
        End Sub

        ''' <summary>Ends the show: its window leaves SlideShowWindows and SlideShowEnd is raised once.</summary>
        Public Sub [Exit]()
            Dim application As Application = _window.Presentation.Application
            If application.SlideShowWindows.Remove(_window) Then application.OnSlideShowEnd(_window.Presentation)
        End Sub
    End Class
End Namespace
