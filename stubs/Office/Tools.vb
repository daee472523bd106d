' Stand-in for the add-in runtime (Microsoft.Office.Tools and
' Microsoft.VisualStudio.Tools.Applications.Runtime): the base class that the generated ThisAddIn part
' inherits, the factory it is handed, and the entry points through which the host loads and unloads it.
Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(ByVal index As Integer)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools

    Public Class Factory
        Private ReadOnly Ribbons As New Ribbon.RibbonFactory

        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return Ribbons
        End Function

        Public Function CreateCustomTaskPaneCollection(ByVal host As Object, ByVal hostItem As Object, ByVal primaryCookie As String, ByVal identifier As String, ByVal containerComponent As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection
        End Function
    End Class

    ''' <summary>This host shows no task panes: the collection stays empty.</summary>
    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class AddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler
        Private ReadOnly Services As IServiceProvider

        Protected Sub New(ByVal factory As Factory, ByVal serviceProvider As IServiceProvider, ByVal primaryCookie As String, ByVal identifier As String)
            Services = serviceProvider
        End Sub

        ' Host side: loading runs the steps in the runtime's order.
        Public Sub Load()
            Initialize()
            InitializeDataBindings()
            FinishInitialization()
        End Sub

        ' Host side: unloading.
        Public Sub Unload()
            OnShutdown()
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Protected Function GetHostItem(Of T)(ByVal type As Type, ByVal name As String) As T
            Return CType(Services.GetService(type), T)
        End Function

        ''' <summary>This host caches no data for the add-in, so there is no data host.</summary>
        Protected ReadOnly Property DataHost As Object
            Get
                Return Nothing
            End Get
        End Property

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub
    End Class

End Namespace
