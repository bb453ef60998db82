' Stand-in for the VSTO runtime (Microsoft.Office.Tools, Microsoft.Office.Tools.Outlook and
' Microsoft.VisualStudio.Tools.Applications.Runtime), which only an Office install provides. It holds the
' members that the add-in's designer file calls; Host.vb loads the add-in through them.
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>Marks the class that the runtime creates when it loads the add-in.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute

        Sub New(ByVal order As Integer)
        End Sub
    End Class

    ''' <summary>The calls by which the runtime starts and stops an add-in.</summary>
    Public Interface IEntryPoint
        Sub Initialize()
        Sub InitializeDataBindings()
        Sub FinishInitialization()
        Sub OnShutdown()
    End Interface

    ''' <summary>Cached data of a document; an Outlook add-in has none.</summary>
    Public Interface ICachedDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(ByVal hostItem As Object)
        Sub StartCaching(ByVal hostItem As Object, ByVal memberName As String)
        Sub StopCaching(ByVal hostItem As Object, ByVal memberName As String)
        Function IsCached(ByVal hostItem As Object, ByVal memberName As String) As Boolean
        Function NeedsFill(ByVal hostItem As Object, ByVal memberName As String) As Boolean
    End Interface

End Namespace

Namespace Microsoft.Office.Tools

    Public Class CustomTaskPaneCollection
        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Outlook

    Public Class Factory
        Public Function CreateCustomTaskPaneCollection(ByVal host As Object, ByVal hostContext As Object, ByVal primaryCookie As String, ByVal identifier As String, ByVal containerComponent As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection
        End Function
    End Class

    Public Class OutlookAddInBase
        Implements IEntryPoint
        Public Event Startup As EventHandler
        Private ReadOnly ServiceProvider As IServiceProvider

        Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            Me.ServiceProvider = serviceProvider
        End Sub

        Protected ReadOnly Property DataHost As ICachedDataHost
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>The host's object of that type, as the host's service provider hands it over.</summary>
        Protected Function GetHostItem(Of T)(ByVal type As Type, ByVal primaryCookie As String) As T
            Return CType(ServiceProvider.GetService(type), T)
        End Function

        Protected Overridable Sub Initialize() Implements IEntryPoint.Initialize
        End Sub

        Protected Overridable Sub InitializeDataBindings() Implements IEntryPoint.InitializeDataBindings
        End Sub

        Protected Overridable Sub FinishInitialization() Implements IEntryPoint.FinishInitialization
        End Sub

        Protected Overridable Sub OnShutdown() Implements IEntryPoint.OnShutdown
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub
    End Class

End Namespace
