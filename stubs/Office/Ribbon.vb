' Stand-in for the add-in runtime's ribbon (Microsoft.Office.Tools.Ribbon): the controls that the
' designer part creates, and the host-side calls PerformLoad and PerformClick with which the host
' raises the ribbon's Load and a control's Click, as the program does when it shows the tab and the
' user clicks.
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonFactory
        ''' <summary>Host side: the ribbons made on this factory, the ones the host shows.</summary>
        Public ReadOnly Property Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function

        Public Function CreateRibbonToggleButton() As RibbonToggleButton
            Return New RibbonToggleButton
        End Function
    End Class

    Public Class RibbonComponent
        Public Property Name As String
        Public Property Label As String

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonControl
        Inherits RibbonComponent
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Event Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs)
        Public Property Image As System.Drawing.Image
        Public Property ShowImage As Boolean
        Public Property ControlSize As RibbonControlSize

        ''' <summary>Host side: the user clicks the control; the host delivers no click to a disabled one.</summary>
        Public Overridable Sub PerformClick()
            If Enabled Then RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public Class RibbonToggleButton
        Inherits RibbonButton
        Public Property Checked As Boolean

        Public Overrides Sub PerformClick()
            If Enabled Then Checked = Not Checked
            MyBase.PerformClick()
        End Sub
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonBase
        Inherits System.ComponentModel.Component
        Public Event Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs)
        Public ReadOnly Property Factory As RibbonFactory
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Property Name As String
        Public Property RibbonType As String

        Public Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
            factory.Ribbons.Add(Me)
        End Sub

        ' Host side: the host shows the ribbon.
        Public Sub PerformLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub
    End Class

    ''' <summary>Hands out the one ribbon of a type that the factory shows, made the first time it is asked for.</summary>
    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly Factory As RibbonFactory

        Protected Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        Protected Function GetRibbon(Of T As {RibbonBase, New})() As T
            Dim made = Factory.Ribbons.OfType(Of T).FirstOrDefault()
            Return If(made, New T)
        End Function
    End Class

End Namespace
