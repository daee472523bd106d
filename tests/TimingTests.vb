' The Timing button's job through ThisAddIn.ShowTimings, with the dialog answered as a user would.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Xunit

''' <summary>
''' Drives the Timing job through ThisAddIn.ShowTimings or the ribbon button, with User answering
''' the modal windows in queue order. Answer treats the window on top as the Timing dialog,
''' optionally reports the schedule it opened with, writes a new schedule into TimingProperties and
''' clicks OK. The tests check which slides receive the schedule, what OK, Cancel and closing do,
''' the validation messages, and how the dialog's controls follow the options.
''' </summary>
Public Class TimingTests

    Private Shared Function Answer(ByVal schedule As String, Optional ByVal opened As Action(Of String) = Nothing) As Action(Of Form)
        Return Sub(f)
                   Dim dialog = CType(f, GARVETIX.frmTimings)
                   ' Reads the shown schedule before it is overwritten.
                   If opened IsNot Nothing Then opened(dialog.TimingProperties)
                   dialog.TimingProperties = schedule
                   dialog.cmdOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub SelectionMakesTheSelectedSlidesTheTargets()
        Dim addIn = Start()
        Dim pres = App.NewPresentation(4)
        pres.Slides(2).Tags.Add("PlanPoint", Past)
        App.SelectSlides(2, 3)
        Assert.True(Host.Control(Of Microsoft.Office.Tools.Ribbon.RibbonButton)("ButtonTimings").Enabled)
        Dim shown = ""
        Using New User(Answer(Visible, Sub(s) shown = s))
            Click("ButtonTimings")
        End Using
        ' The dialog opens with the past schedule of slide 2, the first selected slide, and OK
        ' writes the new one to both selected slides only.
        Assert.Equal(Past, shown)
        Assert.Equal({Nothing, Visible, Visible, Nothing}, pres.Slides.Select(Function(s) If(s.Tags.Count = 0, Nothing, s.Tags.Value(1))))
    End Sub

    <Fact>
    Public Sub OkReplacesTheScheduleDisabledClearsItAndCancelChangesNothing()
        Dim addIn = Start()
        Dim pres = App.NewPresentation(2)
        App.SelectSlides(1)
        Dim later = Schedule(0, 3, "09:00", "10:00")
        Using New User(Answer(Visible), Answer(later))
            addIn.ShowTimings()
            addIn.ShowTimings()
        End Using
        ' A second OK replaces the first schedule, so the slide still holds a single tag.
        Assert.Equal(1, pres.Slides(1).Tags.Count)
        Assert.Equal(later, pres.Slides(1).Tags.Value(1))

        ' Cancel and closing the window both leave the stored schedule unchanged.
        Using New User(Sub(f) CType(f, GARVETIX.frmTimings).cmdCancel.PerformClick(), Sub(f) f.Close())
            addIn.ShowTimings()
            addIn.ShowTimings()
        End Using
        Assert.Equal(later, pres.Slides(1).Tags.Value(1))

        pres.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoTrue
        Using New User(Answer(""))
            addIn.ShowTimings()
        End Using
        ' OK with an empty schedule removes the tag and unhides the slide.
        Assert.Equal(0, pres.Slides(1).Tags.Count)
        Assert.Equal(MsoTriState.msoFalse, pres.Slides(1).SlideShowTransition.Hidden)
    End Sub

    <Fact>
    Public Sub OkRefusesBadDatesBadTimesAndNoDayWithTheDialogLeftOpen()
        Dim addIn = Start()
        Dim pres = App.NewPresentation(1)
        Dim messages As New List(Of String)
        Dim stillOpen As New List(Of Boolean)
        Dim refused = Dismiss(messages)
        Dim check = Sub(f As Form)
                        stillOpen.Add(TypeOf f Is GARVETIX.frmTimings AndAlso f.Visible)
                        f.Close()
                    End Sub
        ' After each refused schedule the message is closed and the next answer goes to the same
        ' dialog: start date after stop date, 10:00 before 09:00, then no weekday; the last step
        ' finds the dialog still open and closes it.
        Using New User(Answer(Schedule(2, 1)), refused, Answer(Schedule(0, 1, "10:00", "09:00")), refused, Answer(Schedule(0, 1, onlyOn:="0000000")), refused, check)
            addIn.ShowTimings()
        End Using
        Assert.Equal(3, messages.Count)
        Assert.Contains("Start date must be less then the stop date.", messages(0))
        Assert.Contains("Start time must be less then the stop time.", messages(1))
        Assert.Contains("No day selected. Please select at least one day.", messages(2))
        Assert.Equal({True}, stillOpen)
        Assert.Equal(0, pres.Slides(1).Tags.Count)
    End Sub

    <Fact>
    Public Sub TimingPropertiesReadsBackAndSetControlsFollowsTheOptions()
        Start()
        Using dialog As New GARVETIX.frmTimings
            Dim schedule = Host.Schedule(0, 5, "09:30", "18:00", onlyOn:="1010100", high:=True)
            ' Tab-separated input is accepted and reads back with line feeds.
            dialog.TimingProperties = schedule.Replace(vbLf, vbTab)
            Assert.Equal(schedule, dialog.TimingProperties)
            Assert.True(dialog.dtTimeFrom.Enabled)
            Assert.True(dialog.chkOnlyOnMonday.Enabled)
            ' The StartExactly caption shows the start time in short format and follows edits of
            ' the time picker.
            Assert.Contains(CDate("09:30").ToString("t"), dialog.chkStartExactly.Text)

            dialog.dtTimeFrom.Text = "11:15"
            Assert.Contains(CDate("11:15").ToString("t"), dialog.chkStartExactly.Text)

            ' An all-day schedule on every day disables the time picker and the weekday boxes but
            ' keeps the dates enabled.
            dialog.TimingProperties = Host.Schedule(0, 5)
            Assert.False(dialog.dtTimeFrom.Enabled)
            Assert.False(dialog.chkOnlyOnMonday.Enabled)
            Assert.True(dialog.dtDateFrom.Enabled)

            ' An empty schedule disables the options and reads back as empty.
            dialog.TimingProperties = ""
            Assert.Equal("", dialog.TimingProperties)
            Assert.False(dialog.dtDateFrom.Enabled)
            Assert.False(dialog.optTimeAllDay.Enabled)
            Assert.False(dialog.chkHighestPriority.Enabled)
        End Using
    End Sub
End Class
