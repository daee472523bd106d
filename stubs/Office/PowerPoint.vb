' Stand-in for the presentation program's object model (Microsoft.Office.Interop.PowerPoint): an
' in-memory host with the members that the add-in calls, and the host-side calls (NewPresentation,
' OpenPresentation, ClosePresentation, SelectSlides, RunSlideShow) with which the example program
' does for its user what the program does, raising the same events.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpSelectionType
        ppSelectionNone = 0
        ppSelectionSlides = 1
    End Enum

    ''' <summary>The host's collections count from 1.</summary>
    Public Class HostCollection(Of T)
        Implements IEnumerable(Of T)
        Friend ReadOnly List As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                If Index < 1 OrElse Index > List.Count Then Throw New COMException("The index into the specified collection is out of bounds.")
                Return List(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Application
        Public Event PresentationNew(ByVal Pres As Presentation)
        Public Event PresentationOpen(ByVal Pres As Presentation)
        Public Event PresentationClose(ByVal Pres As Presentation)
        Public Event WindowSelectionChange(ByVal Sel As Selection)
        Public Event SlideShowBegin(ByVal Wn As SlideShowWindow)
        Public Event SlideShowNextSlide(ByVal Wn As SlideShowWindow)
        Public Event SlideShowEnd(ByVal Pres As Presentation)

        Public ReadOnly Property Version As String
        ''' <summary>
        ''' These are fixed values in this stub that no window follows, unlike PowerPoint, where
        ''' they report and move the application window.
        ''' </summary>
        Public Property Left As Single = 0
        Public Property Top As Single = 0
        Public Property Width As Single = 1024
        Public Property Height As Single = 768
        Public ReadOnly Property SlideShowWindows As New HostCollection(Of SlideShowWindow)
        Private Pres As Presentation
        Private Window As DocumentWindow

        Public Sub New(ByVal version As String)
            Me.Version = version
        End Sub

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                If Pres Is Nothing Then Throw New COMException("Invalid request. There is no active presentation.")
                Return Pres
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As DocumentWindow
            Get
                If Window Is Nothing Then Throw New COMException("Invalid request. There is no currently active document window.")
                Return Window
            End Get
        End Property

        ' Host side: the user makes a new presentation of slideCount slides.
        Public Function NewPresentation(ByVal slideCount As Integer) As Presentation
            Dim made As New Presentation(slideCount, "Presentation" & slideCount)
            Activate(made)
            RaiseEvent PresentationNew(made)
            Return made
        End Function

        ' Host side: the user opens a presentation file.
        Public Sub OpenPresentation(ByVal opened As Presentation)
            Activate(opened)
            RaiseEvent PresentationOpen(opened)
        End Sub

        ' Host side: the user closes the active presentation; the event comes before it is gone.
        Public Sub ClosePresentation()
            Dim closing As Presentation = ActivePresentation
            RaiseEvent PresentationClose(closing)
            Pres = Nothing
            Window = Nothing
        End Sub

        ' Host side: the user selects these slides in the slide pane.
        Public Sub SelectSlides(ByVal ParamArray indexes() As Integer)
            Dim range As New SlideRange
            For Each i In indexes
                range.List.Add(ActivePresentation.Slides(i))
            Next
            Window.Selection = New Selection(If(indexes.Length = 0, PpSelectionType.ppSelectionNone, PpSelectionType.ppSelectionSlides), range)
            RaiseEvent WindowSelectionChange(Window.Selection)
        End Sub

        ' Host side: the user starts the slide show; it opens on the first slide that is not hidden.
        Public Function RunSlideShow() As SlideShowWindow
            Dim wn As New SlideShowWindow(Me, ActivePresentation)
            Dim first = wn.Presentation.Slides.FirstOrDefault(Function(s) s.SlideShowTransition.Hidden <> MsoTriState.msoTrue)
            wn.View.Position = If(first Is Nothing, 0, first.SlideIndex)
            wn.Presentation.SlideShowWindow = wn
            SlideShowWindows.List.Add(wn)
            RaiseEvent SlideShowBegin(wn)
            Return wn
        End Function

        Private Sub Activate(ByVal opened As Presentation)
            Pres = opened
            Window = New DocumentWindow With {.Selection = New Selection(PpSelectionType.ppSelectionNone, New SlideRange)}
        End Sub

        Friend Sub ShowMoved(ByVal wn As SlideShowWindow)
            RaiseEvent SlideShowNextSlide(wn)
        End Sub

        Friend Sub ShowEnded(ByVal wn As SlideShowWindow)
            SlideShowWindows.List.Remove(wn)
            wn.Presentation.SlideShowWindow = Nothing
            RaiseEvent SlideShowEnd(wn.Presentation)
        End Sub
    End Class

    Public Class DocumentWindow
        Public Property Selection As Selection
    End Class

    Public Class Selection
        Public ReadOnly Property Type As PpSelectionType
        Public ReadOnly Property SlideRange As SlideRange

        Friend Sub New(ByVal type As PpSelectionType, ByVal range As SlideRange)
            Me.Type = type
            SlideRange = range
        End Sub
    End Class

    Public Class SlideRange
        Inherits HostCollection(Of Slide)
    End Class

    Public Class Presentation
        Public ReadOnly Property Slides As New Slides
        Public ReadOnly Property FullName As String
        Public Property Saved As MsoTriState = MsoTriState.msoTrue
        Public Property SlideShowWindow As SlideShowWindow

        ' Host side: a presentation of slideCount empty slides, as the file on disk holds it.
        Public Sub New(ByVal slideCount As Integer, ByVal fullName As String)
            Me.FullName = fullName
            For i = 1 To slideCount
                Slides.List.Add(New Slide(Me, i))
            Next
        End Sub
    End Class

    Public Class Slides
        Inherits HostCollection(Of Slide)
    End Class

    Public Class Slide
        Public ReadOnly Property SlideIndex As Integer
        Public ReadOnly Property Tags As Tags
        Public ReadOnly Property Shapes As Shapes
        Public ReadOnly Property SlideShowTransition As SlideShowTransition

        Friend Sub New(ByVal pres As Presentation, ByVal index As Integer)
            SlideIndex = index
            Tags = New Tags(pres)
            Shapes = New Shapes(pres)
            SlideShowTransition = New SlideShowTransition(pres)
        End Sub
    End Class

    Public Class SlideShowTransition
        Private ReadOnly Pres As Presentation
        Private HiddenState As MsoTriState = MsoTriState.msoFalse

        Friend Sub New(ByVal pres As Presentation)
            Me.Pres = pres
        End Sub

        Public Property Hidden As MsoTriState
            Get
                Return HiddenState
            End Get
            Set(ByVal value As MsoTriState)
                HiddenState = value
                Pres.Saved = MsoTriState.msoFalse
            End Set
        End Property
    End Class

    ''' <summary>Names are stored in upper case; Add on a name that is there replaces its value.</summary>
    Public Class Tags
        Private ReadOnly Pres As Presentation
        Private ReadOnly Names As New List(Of String)
        Private ReadOnly Values As New List(Of String)

        Friend Sub New(ByVal pres As Presentation)
            Me.Pres = pres
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property

        Public ReadOnly Property Name(ByVal Index As Integer) As String
            Get
                Return Names(Position(Index))
            End Get
        End Property

        Public ReadOnly Property Value(ByVal Index As Integer) As String
            Get
                Return Values(Position(Index))
            End Get
        End Property

        Public Sub Add(ByVal Name As String, ByVal Value As String)
            Dim i = Names.IndexOf(Name.ToUpperInvariant())
            If i < 0 Then
                Names.Add(Name.ToUpperInvariant())
                Values.Add(Value)
            Else
                Values(i) = Value
            End If
            Pres.Saved = MsoTriState.msoFalse
        End Sub

        Public Sub Delete(ByVal Name As String)
            Dim i = Names.IndexOf(Name.ToUpperInvariant())
            If i < 0 Then Return
            Names.RemoveAt(i)
            Values.RemoveAt(i)
            Pres.Saved = MsoTriState.msoFalse
        End Sub

        Private Function Position(ByVal Index As Integer) As Integer
            If Index < 1 OrElse Index > Names.Count Then Throw New COMException("Tags (unknown member) : Integer out of range. " & Index & " is not in the valid range of 1 to " & Names.Count & ".")
            Return Index - 1
        End Function
    End Class

    Public Class Shapes
        Inherits HostCollection(Of Shape)
        Private ReadOnly Pres As Presentation

        Friend Sub New(ByVal pres As Presentation)
            Me.Pres = pres
        End Sub

        ''' <summary>Width and Height of -1 keep the picture's own size; a missing file raises an error.</summary>
        Public Function AddPicture(ByVal FileName As String, ByVal LinkToFile As MsoTriState, ByVal SaveWithDocument As MsoTriState, ByVal Left As Single, ByVal Top As Single, Optional ByVal Width As Single = -1, Optional ByVal Height As Single = -1) As Shape
            If Not IO.File.Exists(FileName) Then Throw New COMException("The specified file wasn't found: " & FileName)
            ' The picture is never read and Left, Top, Width, Height, LinkToFile and
            ' SaveWithDocument are ignored in this stub, unlike PowerPoint, which inserts the
            ' picture at Left and Top with the given or its own size.
            Dim added As New Shape(Me)
            List.Add(added)
            Pres.Saved = MsoTriState.msoFalse
            Return added
        End Function

        Friend Sub Remove(ByVal gone As Shape)
            List.Remove(gone)
            Pres.Saved = MsoTriState.msoFalse
        End Sub

        Friend ReadOnly Property Presentation As Presentation
            Get
                Return Pres
            End Get
        End Property
    End Class

    Public Class Shape
        Private ReadOnly Parent As Shapes
        Private VisibleState As MsoTriState = MsoTriState.msoTrue
        Public ReadOnly Property Tags As Tags

        Friend Sub New(ByVal parent As Shapes)
            Me.Parent = parent
            Tags = New Tags(parent.Presentation)
        End Sub

        Public Property Visible As MsoTriState
            Get
                Return VisibleState
            End Get
            Set(ByVal value As MsoTriState)
                VisibleState = value
                Parent.Presentation.Saved = MsoTriState.msoFalse
            End Set
        End Property

        Public Sub Delete()
            Parent.Remove(Me)
        End Sub
    End Class

    Public Class SlideShowWindow
        Friend ReadOnly Application As Application
        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property View As SlideShowView

        Friend Sub New(ByVal app As Application, ByVal pres As Presentation)
            Application = app
            Presentation = pres
            View = New SlideShowView(Me)
        End Sub
    End Class

    Public Class SlideShowView
        Private ReadOnly Window As SlideShowWindow
        Friend Position As Integer
        Private Ended As Boolean

        Friend Sub New(ByVal wn As SlideShowWindow)
            Window = wn
        End Sub

        Public ReadOnly Property CurrentShowPosition As Integer
            Get
                Return Position
            End Get
        End Property

        ''' <summary>Moves to the next slide that is not hidden; past the last one the show ends.</summary>
        Public Sub [Next]()
            Dim slides = Window.Presentation.Slides
            For i = Position + 1 To slides.Count
                If slides(i).SlideShowTransition.Hidden <> MsoTriState.msoTrue Then
                    GotoSlide(i)
                    Return
                End If
            Next
            [Exit]()
        End Sub

        Public Sub GotoSlide(ByVal Index As Integer, Optional ByVal ResetSlide As MsoTriState = MsoTriState.msoTrue)
            ' ResetSlide is ignored in this stub, unlike PowerPoint, where msoTrue restarts the
            ' slide's animations.
            Position = Window.Presentation.Slides(Index).SlideIndex
            Window.Application.ShowMoved(Window)
        End Sub

        Public Sub [Exit]()
            If Ended Then Return
            Ended = True
            Window.Application.ShowEnded(Window)
        End Sub
    End Class

End Namespace
