' The scheduling rules of clsPlanPoint that the slide-show and Timing jobs rest on.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Xunit

''' <summary>
''' Calls clsPlanPoint directly on one-slide presentations to pin down the rules that decide whether
''' a slide is shown. Shown resets OneVisible, processes slide 1 with the given schedule and then
''' checks that the slide's Hidden flag agrees with OneVisible. The other tests cover the
''' high-priority search over a running show and the writing, reading and removing of the PlanPoint
''' tags.
''' </summary>
Public Class PlanPointTests
    Private ReadOnly PlanPoint As New GARVETIX.clsPlanPoint(New PresentationPoint.Library.Application With {.Company = "ExampleSoft", .ProgramName = "PlanPoint"})

    Private Function Shown(ByVal schedule As String, Optional ByVal hidden As Boolean = False) As Boolean
        Dim pres As New Presentation(1, "rules.pptx")
        If hidden Then pres.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoTrue
        ' Reset so that the value read afterwards reflects this one slide only.
        PlanPoint.OneVisible = False
        PlanPoint.ProcessSlide(pres, 1, schedule, True)
        ' The slide is unhidden exactly when it counts as visible, so either value can stand for
        ' the outcome.
        Assert.Equal(PlanPoint.OneVisible, pres.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoFalse)
        Return PlanPoint.OneVisible
    End Function

    <Fact>
    Public Sub DateRangeCountsItsWholeLastDay()
        ' Today-to-today shows at any hour, so the stop date counts to the end of that day; a
        ' range ending yesterday or starting tomorrow hides.
        Assert.True(Shown(Schedule(0, 0)))
        Assert.False(Shown(Schedule(-5, -1)))
        Assert.False(Shown(Schedule(1, 5)))
    End Sub

    <Fact>
    Public Sub TimeWindowStartIsInclusiveAndEndExclusive()
        ' At 23:59 it waits into the next minute, e.g. from 23:59:20 it sleeps 41 s, so the window
        ' ending at 23:59 never collapses to nothing.
        If Now.ToString("HH:mm") = "23:59" Then Threading.Thread.Sleep(61000 - Now.Second * 1000)
        Dim minute = Now.ToString("HH:mm")
        ' A window starting this minute shows while one ending this minute hides: start inclusive,
        ' end exclusive.
        Assert.True(Shown(Schedule(0, 0, minute, "23:59")))
        Assert.False(Shown(Schedule(0, 0, "00:00", minute)))
    End Sub

    <Fact>
    Public Sub WeekdayFlagsDecideTheDay()
        ' DayOfWeek counts from Sunday as 0; adding 6 mod 7 makes Monday 0 and Sunday 6, e.g.
        ' Wednesday 3 gives 2.
        Dim today = (CInt(Now.DayOfWeek) + 6) Mod 7
        ' For Wednesday this gives 0010000 and, in the next line, 1101111.
        Dim only = New String("0"c, 7).Remove(today, 1).Insert(today, "1")
        Dim allBut = New String("1"c, 7).Remove(today, 1).Insert(today, "0")
        Assert.True(Shown(Schedule(0, 0, onlyOn:=only)))
        Assert.False(Shown(Schedule(0, 0, onlyOn:=allBut)))
        Assert.True(Shown(Schedule(0, 0, onlyOn:=Nothing)))
    End Sub

    <Fact>
    Public Sub StartExactlyKeepsTheSlideHiddenOutsideItsStartSecond()
        ' At exactly midnight it waits 1.1 s, so the current second is never the start second of a
        ' window beginning at 00:00.
        If Now.ToString("T") = CDate("00:00").ToString("T") Then Threading.Thread.Sleep(1100)
        ' With StartExactly set, the slide ends up hidden whatever its prior flag, even when the
        ' window covers the whole day.
        Assert.False(Shown(Schedule(-1, 1, exactly:=True)))
        Assert.False(Shown(Schedule(-1, 1, exactly:=True), hidden:=True))
        Assert.False(Shown(Schedule(-1, 1, "00:00", "23:59", exactly:=True), hidden:=True))
    End Sub

    <Fact>
    Public Sub SlideWithoutSettingsCountsAsVisibleAndKeepsItsFlag()
        Dim pres As New Presentation(1, "rules.pptx")
        pres.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoTrue
        PlanPoint.OneVisible = False
        ' Empty settings count as visible but leave the hidden flag as it was.
        PlanPoint.ProcessSlide(pres, 1, "", True)
        Assert.True(PlanPoint.OneVisible)
        Assert.Equal(MsoTriState.msoTrue, pres.Slides(1).SlideShowTransition.Hidden)
    End Sub

    <Fact>
    Public Sub NextHighPrioritySlideSearchesFromTheCurrentSlideAndWraps()
        Dim host As New Microsoft.Office.Interop.PowerPoint.Application("16.0")
        Dim pres = host.NewPresentation(5)
        Dim show = host.RunSlideShow()
        ' With no high-priority slide the search returns 0.
        Assert.Equal(0, PlanPoint.NextHighPrioritySlide(pres))
        PlanPoint.SetTag(pres, 2, Schedule(0, 1, high:=True))
        PlanPoint.SetTag(pres, 4, Schedule(0, 1, high:=True))
        PlanPoint.SetTag(pres, 5, Schedule(0, 1))
        show.View.GotoSlide(3)
        ' From slide 3 the next high-priority slide is 4; on slide 4 the current slide itself
        ' counts; from slide 5 the search wraps to slide 2, skipping the normal-priority slide 5.
        Assert.Equal(4, PlanPoint.NextHighPrioritySlide(pres))
        show.View.GotoSlide(4)
        Assert.Equal(4, PlanPoint.NextHighPrioritySlide(pres))
        show.View.GotoSlide(5)
        Assert.Equal(2, PlanPoint.NextHighPrioritySlide(pres))
    End Sub

    <Fact>
    Public Sub TagsAreWrittenFoundAndRemoved()
        Dim pres As New Presentation(3, "rules.pptx")
        Assert.False(PlanPoint.PlanPointEnabled(pres))
        Assert.Null(PlanPoint.SlideSettings(pres, 2))
        ' Foreign tags before and after the PlanPoint tag check that lookups and removal touch
        ' only that tag.
        pres.Slides(2).Tags.Add("Other", "kept")
        PlanPoint.SetTag(pres, 2, Visible)
        pres.Slides(2).Tags.Add("After", "kept too")
        Assert.True(PlanPoint.PlanPointEnabled(pres))
        Assert.True(PlanPoint.PlanPointEnabled(pres, 2))
        Assert.False(PlanPoint.PlanPointEnabled(pres, 3))
        Assert.Equal(Visible, PlanPoint.SlideSettings(pres, 2))

        pres.Slides(2).SlideShowTransition.Hidden = MsoTriState.msoTrue
        ' An empty schedule unhides the slide but leaves the stored settings in place.
        PlanPoint.SetTag(pres, 2, "")
        Assert.Equal(MsoTriState.msoFalse, pres.Slides(2).SlideShowTransition.Hidden)
        Assert.Equal(Visible, PlanPoint.SlideSettings(pres, 2))

        PlanPoint.RemoveTags(pres, 2)
        Assert.Null(PlanPoint.SlideSettings(pres, 2))
        ' Removal keeps the other tags, in their order.
        Assert.Equal({"kept", "kept too"}, {pres.Slides(2).Tags.Value(1), pres.Slides(2).Tags.Value(2)})
        Assert.False(PlanPoint.PlanPointEnabled(pres))
    End Sub
End Class
