' Stand-in for the VSTO runtime, which this machine lacks: only the members that ThisAddIn calls,
' plus Load and Unload, through which the host's part starts and shuts down an add-in.
Namespace Microsoft.VisualStudio.Tools.Applications.Runtime
    ''' <summary>Marks the class that the host creates and starts.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(ByVal index As Integer)
        End Sub
    End Class
End Namespace

Namespace Microsoft.Office.Tools
    Public MustInherit Class AddInBase
        Private ReadOnly _serviceProvider As IServiceProvider

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            _serviceProvider = serviceProvider
        End Sub

        ''' <summary>The host's call that starts the add-in, in VSTO's order.</summary>
        Public Sub Load()
            Initialize()
            InitializeDataBindings()
            FinishInitialization()
        End Sub

        ''' <summary>The host's call that shuts the add-in down.</summary>
        Public Sub Unload()
            OnShutdown()
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The host item of the given type, as the host's service provider hands it out.</summary>
        Protected Function GetHostItem(Of T)(ByVal primaryType As Type, ByVal primaryCookie As String) As T
            Return CType(_serviceProvider.GetService(primaryType), T)
        End Function

        ''' <summary>Nothing: this host keeps no cached data for an add-in.</summary>
        Protected ReadOnly Property DataHost As IDataHost
            Get
                Return Nothing
            End Get
        End Property

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub
    End Class

    ''' <summary>The cached-data host; no host here hands one in.</summary>
    Public Interface IDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(ByVal hostItem As Object)
        Sub StartCaching(ByVal hostItem As Object, ByVal memberName As String)
        Sub StopCaching(ByVal hostItem As Object, ByVal memberName As String)
        Function IsCached(ByVal hostItem As Object, ByVal memberName As String) As Boolean
        Function NeedsFill(ByVal hostItem As Object, ByVal memberName As String) As Boolean
    End Interface

    Public Class Factory
        Public Function CreateCustomTaskPaneCollection(ByVal serviceProvider As IServiceProvider, ByVal hostContext As Object, ByVal primaryCookie As String, ByVal identifier As String, ByVal containerComponent As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection
        End Function

        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return New Ribbon.RibbonFactory
        End Function
    End Class

    ''' <summary>The add-in's task panes; this add-in has none.</summary>
    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonFactory
    End Class
End Namespace
