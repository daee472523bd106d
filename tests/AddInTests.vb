' The add-in's jobs, started on the host stand-in as the example starts it.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools.Ribbon
Imports Xunit

''' <summary>
''' Starts the add-in through Example.Program as a PowerPoint host would and drives it like a user:
''' creating, opening and closing presentations, clicking ribbon controls and running slide shows.
''' Assertions read ribbon control state, slide Hidden flags, shape counts, the log and the
''' addresses recorded by Browser. Slide schedules are written as "PlanPoint" tags in the Timing
''' dialog's format by Host.Schedule, relative to today. Log and Browser are created before Start
''' where they are used, so the log offset and the PATH change are in place before the add-in does
''' anything.
''' </summary>
Public Class AddInTests

    <Fact>
    Public Sub LoadDisablesTimingAndShowIconAndUpperCasesTheTabOnVersion15()
        ' With version "15.0" the tab label is upper-cased and, with no presentation open, Timing
        ' and ShowIcon start disabled; the second start with "16.0" shows that the label is
        ' decided again on each start.
        Start("15.0")
        Assert.Equal("PLANPOINT", Example.Program.Ribbon.Tabs(0).Label)
        Assert.False(Control(Of RibbonButton)("ButtonTimings").Enabled)
        Assert.False(Control(Of RibbonButton)("ToggleButtonShowIcon").Enabled)
        Start("16.0")
        Assert.Equal("PlanPoint", Example.Program.Ribbon.Tabs(0).Label)
    End Sub

    <Fact>
    Public Sub NewOpenAndCloseSetTheRibbonControls()
        Start()
        Dim timing = Control(Of RibbonButton)("ButtonTimings")
        Dim showIcon = Control(Of RibbonToggleButton)("ToggleButtonShowIcon")
        ' A new presentation enables ShowIcon, unchecked because no slide holds an icon; Timing
        ' stays disabled here, while the Timing tests see it enabled once slides are selected.
        App.NewPresentation(3)
        Assert.False(timing.Enabled)
        Assert.True(showIcon.Enabled)
        Assert.False(showIcon.Checked)
        App.ClosePresentation()
        Assert.False(timing.Enabled)
        Assert.False(showIcon.Enabled)

        ' A picture tagged PLANPOINTICON at left -75, off the slide's left edge, is the marker the
        ' add-in looks for, so opening this presentation checks ShowIcon.
        Dim withIcon As New Presentation(2, "icons.pptx")
        withIcon.Slides(2).Shapes.AddPicture(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PlanPoint.bmp"), MsoTriState.msoFalse, MsoTriState.msoTrue, -75, 0).Tags.Add("PLANPOINTICON", "PLANPOINTICON")
        App.OpenPresentation(withIcon)
        Assert.True(showIcon.Enabled)
        Assert.True(showIcon.Checked)
        ' Opening a presentation without the marker unchecks it again, so the check follows the
        ' presentation opened last.
        App.OpenPresentation(New Presentation(2, "plain.pptx"))
        Assert.False(showIcon.Checked)
    End Sub

    <Fact>
    Public Sub ShowIconPutsOneIconOnEachScheduledSlideAndHidesThem()
        Start()
        Dim pres = App.NewPresentation(3)
        ' Slides 1 and 3 carry schedules (one current, one past) and slide 2 has none but already
        ' holds an icon.
        pres.Slides(1).Tags.Add("PlanPoint", Visible)
        pres.Slides(3).Tags.Add("PlanPoint", Past)
        pres.Slides(2).Shapes.AddPicture(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PlanPoint.bmp"), MsoTriState.msoFalse, MsoTriState.msoTrue, -75, 0).Tags.Add("PLANPOINTICON", "PLANPOINTICON")
        Click("ToggleButtonShowIcon")
        ' Every tagged slide gets exactly one icon whether or not its schedule is current, and the
        ' untagged slide loses its icon: counts 1, 0, 1.
        Assert.Equal({1, 0, 1}, pres.Slides.Select(Function(s) s.Shapes.Count))
        Dim icon = pres.Slides(1).Shapes(1)
        Assert.Equal("PLANPOINTICON", icon.Tags.Name(1))
        ' The second click hides the icon rather than deleting it, and the third shows the same
        ' shape again without adding another.
        Click("ToggleButtonShowIcon")
        Assert.Equal(MsoTriState.msoFalse, icon.Visible)
        Click("ToggleButtonShowIcon")
        Assert.Same(icon, pres.Slides(1).Shapes(1))
        Assert.Equal(1, pres.Slides(1).Shapes.Count)
        Assert.Equal(MsoTriState.msoTrue, icon.Visible)
    End Sub

    <Fact>
    Public Sub ShowHidesBySchedulesAndRestoresFlagsAndSavedAtTheEnd()
        ' Slides 1 and 4 are past, slide 2 is current, slides 3 and 5 carry no schedule, and slide
        ' 5 is hidden by hand.
        Start()
        Dim pres = App.NewPresentation(5)
        pres.Slides(1).Tags.Add("PlanPoint", Past)
        pres.Slides(2).Tags.Add("PlanPoint", Visible)
        pres.Slides(4).Tags.Add("PlanPoint", Past)
        pres.Slides(5).SlideShowTransition.Hidden = MsoTriState.msoTrue
        pres.Saved = MsoTriState.msoTrue
        Dim log As New Log
        Dim show = App.RunSlideShow()
        ' Untagged slide 3 stays visible and slide 5 keeps its own flag, giving HvvHH.
        Assert.Equal("HvvHH", Hidden(pres))
        Assert.Equal(3, show.View.CurrentShowPosition)
        show.View.Exit()
        ' Leaving the show undoes only the flags the add-in set (slide 5 stays hidden), and Saved
        ' stays true, so running the show leaves the presentation unmodified.
        Assert.Equal("vvvvH", Hidden(pres))
        Assert.Equal(MsoTriState.msoTrue, pres.Saved)
        ' Each slide's schedule is logged on one line, its line feeds written as "|".
        Assert.Contains("SlideInfo of slide 2 " & Visible.Replace(vbLf, "|"), log.Written())
    End Sub

    <Fact>
    Public Sub ShowWithEverySlideHiddenIsEnded()
        Start()
        Dim pres = App.NewPresentation(2)
        pres.Slides(1).Tags.Add("PlanPoint", Past)
        pres.Slides(2).Tags.Add("PlanPoint", Past)
        Dim message As New List(Of String)
        Using New User(Dismiss(message))
            App.RunSlideShow()
        End Using
        Assert.Equal(0, App.SlideShowWindows.Count)
        ' A show with no slide left visible is ended at once, with a single message saying so.
        Assert.Contains("no slides visible", message.Single())
        Threading.Thread.Sleep(1500)
        Assert.Equal("vv", Hidden(pres))

        ' A tick that hides the last visible slide ends the show too; neither the rest of that pass
        ' nor the next minute plans the slides any more.
        pres.Slides(1).Tags.Add("PlanPoint", Visible)
        App.RunSlideShow()
        pres.Slides(1).Tags.Add("PlanPoint", Past)
        Assert.True(Wait(Function() App.SlideShowWindows.Count = 0))
        ' Sleeps until two seconds into the next minute, e.g. from second 40 it sleeps 22 s, so
        ' any per-minute planning would have run before the flags are read.
        Threading.Thread.Sleep(62000 - Now.Second * 1000)
        Assert.Equal("vv", Hidden(pres))
    End Sub

    <Fact>
    Public Sub TimerAdvancesOnANewlyVisibleSlideAndJumpsToAHighPriorityOne()
        Start()
        Dim pres = App.NewPresentation(4)
        pres.Slides(2).Tags.Add("PlanPoint", Past)
        pres.Slides(4).Tags.Add("PlanPoint", Past)
        Dim show = App.RunSlideShow()
        Assert.Equal("vHvH", Hidden(pres))
        ' Making slide 2 current while the show runs unhides it and moves the show onto it,
        ' without unhiding the past slide 4.
        pres.Slides(2).Tags.Add("PlanPoint", Visible)
        Assert.True(Wait(Function() show.View.CurrentShowPosition = 2))
        Assert.Equal("vvvH", Hidden(pres))
        show.View.Exit()

        show = App.RunSlideShow()
        ' A high-priority schedule running from yesterday to tomorrow makes the show jump to slide
        ' 4.
        pres.Slides(4).Tags.Add("PlanPoint", Schedule(-1, 1, high:=True))
        Assert.True(Wait(Function() show.View.CurrentShowPosition = 4))
        ' After a further 300 ms the show is still on slide 4 in a single window, so the jump
        ' neither moves on nor opens another show.
        Threading.Thread.Sleep(300)
        Assert.Equal(4, show.View.CurrentShowPosition)
        Assert.Equal(1, App.SlideShowWindows.Count)
        show.View.Exit()
    End Sub

    <Fact>
    Public Sub WebsiteHelpAndUpdateOpenTheirPages()
        ' Created before Start so the recording xdg-open comes first on the PATH for every page
        ' the add-in opens.
        Dim browser As New Browser
        Start()
        Click("ButtonWebsite")
        Click("ButtonHelp")
        Click("ButtonCheckForUpdate")
        Dim pages = browser.Opened(3)
        Assert.Contains("http://www.examplesoft.example/", pages)
        ' The help and update pages both carry the add-in's namespace, the language "EN" and the
        ' version 1.0.0.0.
        Assert.Contains(pages, Function(p) p.Contains("support") AndAlso p.Contains("GARVETIX") AndAlso p.Contains("EN") AndAlso p.Contains("1.0.0.0"))
        Assert.Contains(pages, Function(p) p.Contains("update") AndAlso p.Contains("GARVETIX") AndAlso p.Contains("EN") AndAlso p.Contains("1.0.0.0"))
    End Sub

    <Fact>
    Public Sub AboutShowsNameVersionAndCopyright()
        Start()
        Dim seen As New List(Of String)
        Using New User(Dismiss(seen))
            Click("ButtonAbout")
        End Using
        ' Single proves the About click shows exactly one window; Dismiss reads its texts, the
        ' message box's own text among them.
        Dim about = seen.Single()
        Assert.Contains("PlanPoint", about)
        Assert.Contains("1.0.0.0", about)
        Assert.Contains("Copyright © ExampleSoft", about)
    End Sub

    <Fact>
    Public Sub AfterTheDialogWasUsedSomeUnloadsOpenTheCompanySite()
        Dim browser As New Browser
        Dim addIn = Start()
        ' With FuncUsed false, 100 unloads open no page at all.
        GARVETIX.FuncUsed = False
        For i = 1 To 100
            addIn.Unload()
        Next
        Assert.Empty(browser.Opened(0))
        App.NewPresentation(1)
        ' Showing the Timing dialog once, closed without OK, is what changes the outcome of the
        ' later unloads.
        Using New User(Sub(f) f.Close())
            addIn.ShowTimings()
        End Using
        For i = 1 To 100
            addIn.Unload()
        Next
        Dim pages = browser.Opened(1)
        ' Between 1 and 99 of the 100 unloads open the site, so it is opened on some unloads but
        ' not on all.
        Assert.InRange(pages.Length, 1, 99)
        Assert.All(pages, Sub(p) Assert.Equal("http://www.examplesoft.example/", p))
    End Sub

    <Fact>
    Public Sub StartLogsItsStartAndTheHostVersion()
        ' The log offset is taken before Start, so only lines written by this start are read.
        Dim log As New Log
        Start("16.0")
        Dim written = log.Written()
        Assert.Contains("Starting GARVETIX", written)
        Assert.Contains("PowerPoint version 16.0", written)
    End Sub
End Class
