' The host's part: registers and loads the add-in on the host stand-in, then turns typed commands
' into what the presentation program does for its user.
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools.Ribbon

Public Module Program
    ''' <summary>
    ''' Host Application made by StartHost; Run, List and HasPresentation all read it, so StartHost
    ''' must run first in the same application domain.
    ''' </summary>
    Public App As Application
    Public Ribbon As RibbonBase

    ''' <summary>Hands the add-in the host's Application, as the add-in runtime does.</summary>
    Public Class HostServices
        Implements IServiceProvider
        Private ReadOnly Host As Application

        Public Sub New(ByVal host As Application)
            Me.Host = host
        End Sub

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Answers only a request for the Application type; any other type gives Nothing.
            Return If(serviceType Is GetType(Application), Host, Nothing)
        End Function
    End Class

    ''' <summary>Registers the add-in as its installer would, then creates the host and loads the add-in into it.</summary>
    Public Function StartHost(ByVal version As String) As GARVETIX.ThisAddIn
        Dim manifest = New Uri(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GARVETIX.vsto")).AbsoluteUri & "|vstolocal"
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Office\PowerPoint\Addins\PresentationPoint.PlanPoint", "Manifest", manifest)
        App = New Application(version)
        Dim factory As New Microsoft.Office.Tools.Factory
        Dim addIn As New GARVETIX.ThisAddIn(factory, New HostServices(App))
        ' The ribbon is looked up only after Load, because a RibbonBase adds itself to the
        ' factory's Ribbons when it is constructed; if the add-in made none, Ribbons(0) throws.
        addIn.Load()
        Ribbon = factory.GetRibbonFactory().Ribbons(0)
        ' Raises the ribbon's Load event once the add-in is loaded, as when the host first shows
        ' the tab.
        Ribbon.PerformLoad()
        Return addIn
    End Function

    Sub Main(ByVal args() As String)
        ' As in its host, the add-in runs in an application domain of its own, with no entry assembly.
        Dim domain = AppDomain.CreateDomain("GARVETIX", Nothing, AppDomain.CurrentDomain.SetupInformation)
        ' The first argument, or "16.0" when there is none, goes in as domain data because RunHost
        ' runs in the new domain and cannot see this one's locals.
        domain.SetData("version", If(args.Length > 0, args(0), "16.0"))
        ' RunHost runs inside the new domain, so App and Ribbon set there are that domain's copies
        ' of the module fields.
        domain.DoCallBack(AddressOf RunHost)
    End Sub

    Private Sub RunHost()
        Dim addIn = StartHost(CStr(AppDomain.CurrentDomain.GetData("version")))
        Console.WriteLine("Host " & App.Version & " started with the add-in. Commands: new N, open N, close, select I J ..., click NAME, show, next, end, list, quit")
        Do
            Dim line = Console.ReadLine()
            ' End of input ends the loop like quit, so Unload still runs.
            If line Is Nothing Then Exit Do
            ' Runs of spaces are dropped, so "  next  " gives {"next"} and a blank line is
            ' skipped.
            Dim words = line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length = 0 Then Continue Do
            If words(0) = "quit" Then Exit Do
            Try
                Run(words)
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message)
            End Try
        Loop
        addIn.Unload()
    End Sub

    Private Sub Run(ByVal words() As String)
        Select Case words(0)
            Case "new", "open"
                Dim count As Integer
                ' A count that does not parse prints usage; 0 or a negative count gives a
                ' presentation with no slides, since the slide loop does not run.
                If words.Length < 2 OrElse Not Integer.TryParse(words(1), count) Then
                    Console.WriteLine("Usage: " & words(0) & " N")
                ElseIf words(0) = "new" Then
                    App.NewPresentation(count)
                Else
                    App.OpenPresentation(New Presentation(count, "Opened" & count & ".pptx"))
                End If
            Case "list"
                List()
            Case "close", "select", "show", "next", "end"
                If Not HasPresentation() Then
                    Console.WriteLine("No presentation is open.")
                    Return
                End If
                ' Read before the command runs; for next and end, Nothing here means no show is
                ' running.
                Dim show = App.ActivePresentation.SlideShowWindow
                Select Case words(0)
                    Case "close" : App.ClosePresentation()
                    ' "select 2 3" selects slides 2 and 3; an index outside the slides throws a
                    ' COMException, and "select" alone gives an empty selection of type none.
                    Case "select" : App.SelectSlides(words.Skip(1).Select(Function(w) CInt(w)).ToArray())
                    Case "show" : App.RunSlideShow()
                    Case Else
                        If show Is Nothing Then
                            Console.WriteLine("No slide show is running.")
                        ElseIf words(0) = "next" Then
                            show.View.Next()
                        Else
                            show.View.Exit()
                        End If
                End Select
            Case "click"
                ' The length check sits in the lambda so a bare "click" finds no control; a toggle
                ' button also passes the RibbonButton test, since it inherits it.
                Dim control = Controls().FirstOrDefault(Function(c) words.Length > 1 AndAlso c.Name = words(1))
                If TypeOf control Is RibbonButton Then
                    CType(control, RibbonButton).PerformClick()
                Else
                    Console.WriteLine("No ribbon control of that name.")
                End If
            Case Else
                Console.WriteLine("Unknown command: " & words(0))
        End Select
    End Sub

    Private Function HasPresentation() As Boolean
        Try
            ' ActivePresentation throws a COMException when none is open; that becomes False.
            Return App.ActivePresentation IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    Public Function Controls() As IEnumerable(Of RibbonControl)
        Return Ribbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items)
    End Function

    Private Sub List()
        If HasPresentation() Then
            Dim pres = App.ActivePresentation
            For Each s As Slide In pres.Slides
                Console.WriteLine("slide " & s.SlideIndex & " hidden=" & (s.SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoTrue) & TagsText(s.Tags))
                For Each sh As Shape In s.Shapes
                    Console.WriteLine("  shape visible=" & (sh.Visible = Microsoft.Office.Core.MsoTriState.msoTrue) & TagsText(sh.Tags))
                Next
            Next
            Console.WriteLine("saved=" & (pres.Saved = Microsoft.Office.Core.MsoTriState.msoTrue))
            If pres.SlideShowWindow IsNot Nothing Then Console.WriteLine("show at slide " & pres.SlideShowWindow.View.CurrentShowPosition)
        Else
            Console.WriteLine("No presentation is open.")
        End If
        For Each t In Ribbon.Tabs
            Console.WriteLine("tab " & t.Label)
        Next
        For Each c In Controls()
            Console.WriteLine(c.Name & " enabled=" & c.Enabled & " visible=" & c.Visible & If(TypeOf c Is RibbonToggleButton, " checked=" & CType(c, RibbonToggleButton).Checked, ""))
        Next
    End Sub

    Private Function TagsText(ByVal tags As Tags) As String
        Dim text = ""
        ' Tags count from 1; with no tags the loop does not run and the text stays empty.
        For i = 1 To tags.Count
            ' Line feeds in a value are shown as | so each slide or shape stays on one output
            ' line; "a" & vbLf & "b" prints as a|b.
            text &= " " & tags.Name(i) & "=" & tags.Value(i).Replace(vbLf, "|")
        Next
        Return text
    End Function
End Module
