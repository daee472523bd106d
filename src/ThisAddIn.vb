' Schedules the slides of a running PowerPoint show, keeps the add-in's ribbon in step with the
' open presentations, and manages a tagged icon picture on PlanPoint slides. clsPlanPoint
' (PPLibPlanPoint) reads each slide's timing settings and hides or shows slides. SlideShowBegin
' records every slide's Hidden flag and the Saved state, runs FirstRun, and starts the one-shot
' tmrRun. Each tick, tmrRun_Elapsed re-evaluates all slides once per new minute and moves the
' show, then ResetTimer re-arms the timer for the next minute boundary. SlideShowEnd stops the
' timer and restores the recorded Hidden flags and Saved state.
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Timers
Partial Public NotInheritable Class ThisAddIn
    ''' <summary>
    ''' One-shot timer that drives per-minute scheduling. Because AutoReset is turned off in
    ''' SlideShowBegin, it only fires again when ResetTimer restarts it. Its Elapsed event runs on a
    ''' thread-pool thread, not PowerPoint's UI thread.
    ''' </summary>
    Private WithEvents tmrRun As New System.Timers.Timer(1000)
    ''' <summary>
    ''' Minute of the last full scheduling pass. The tick handler only evaluates slides when
    ''' Now.Minute differs from this value.
    ''' </summary>
    Private LastMinute As Integer
    ''' <summary>
    ''' Line separator inside a slide's settings string. SlideShowBegin swaps it for "|" so each
    ''' slide logs on one line.
    ''' </summary>
    Private separator As String = vbLf
    ''' <summary>
    ''' True when the presentation was unmodified as the show began, so SlideShowEnd can mark it
    ''' saved again after restoring the Hidden flags.
    ''' </summary>
    Private bSavedState As Boolean
    Private PPLibPlanPoint As clsPlanPoint
    ''' <summary>
    ''' Indices of the selected slides, stored 1-based with element 0 unused. For example, a
    ''' selection of 3 slides gives ReDim(3) and fills elements 1 to 3.
    ''' </summary>
    Private AffectedSlides() As Double
    ''' <summary>
    ''' Each slide's Hidden flag at show start, indexed by SlideIndex from 1, so SlideShowEnd can
    ''' undo the hiding done by scheduling.
    ''' </summary>
    Private SlidesHidden() As MsoTriState
    Private RunTimeSaveState As MsoTriState
    Public Enum PowerPointVersion
        PowerPoint2007
        PowerPoint20002003
    End Enum
    Private _PowerPointVersion As PowerPointVersion
    Private Sub ThisAddIn_Startup() Handles Me.Startup
        Try
            With Globals.Ribbons.Ribbon1
                .EventHandler = Me
                ' Splitting Version on "." gives the major number, for example "15.0" gives 15.
                ' For that major version only, the tab label is upper-cased.
                If CInt(Globals.ThisAddIn.Application.Version.Split(".")(0)) = 15 Then
                    .TabPlanPoint.Label = .TabPlanPoint.Label.ToUpper
                End If
            End With

            ' PPLib is built and configured before anything logs, and clsPlanPoint is given this
            ' same instance.
            PPLib = New PresentationPoint.Library.Application
            PPLib.Company = "ExampleSoft"
            PPLib.ProgramName = "PlanPoint"
            PPLib.Logging.LogDeleteThreshold = 15
            PPLib.Version = My.Application.Info.Version.ToString
            PPLibPlanPoint = New clsPlanPoint(PPLib)
            Dim assemblyVersion As System.Version
            assemblyVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version()
            Dim sVersionNumber As String = assemblyVersion.Major.ToString + "." + assemblyVersion.Minor.ToString + "." + assemblyVersion.Build.ToString + "." + assemblyVersion.Revision.ToString

            PPLib.Logging.LogMessageToFile("Starting " + Reflection.Assembly.GetExecutingAssembly.GetName.ToString + " " + sVersionNumber)
            PPLib.Logging.LogMessageToFile("PowerPoint version " + Globals.ThisAddIn.Application.Version.ToString)
            ' The major version picks the enum value: 9, 10 or 11 map to PowerPoint20002003, and
            ' any other value, such as 16, maps to PowerPoint2007.
            Select Case CInt(Globals.ThisAddIn.Application.Version.Split(".")(0))
                Case 9 To 11
                    _PowerPointVersion = PowerPointVersion.PowerPoint20002003
                Case Else
                    _PowerPointVersion = PowerPointVersion.PowerPoint2007
            End Select
            ' Both buttons stay disabled until a presentation event or a selection change enables
            ' them.
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
        Catch ex As Exception
            ' Any startup failure is shown to the user instead of being passed on to the host.
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "PlanPoint")
        End Try

    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        On Error Resume Next
        ' Only when FuncUsed is set: Int(10 * Rnd() + 1) yields 1 to 10, so the web page opens on
        ' about one shutdown in ten. Errors are ignored so shutdown is never blocked.
        If FuncUsed Then
            Randomize()
            If Int((10 * Rnd()) + 1) = 1 Then
                Call GoToURL("http://www.examplesoft.example/")
            End If
        End If
    End Sub

    Public Sub ShowTimings()
        Try
            Using datTimingForm As New frmTimings
                ' The dialog is pre-filled with the settings of the first selected slide only,
                ' even when several slides are selected.
                datTimingForm.TimingProperties = PPLibPlanPoint.SlideSettings(Globals.ThisAddIn.Application.ActivePresentation, CInt(AffectedSlides(1)))
                If datTimingForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' On OK, each selected slide has its old tags removed before the new settings
                    ' are written, so earlier settings do not linger beside the new ones.
                    For i As Double = 1 To UBound(AffectedSlides)
                        PPLibPlanPoint.RemoveTags(Globals.ThisAddIn.Application.ActivePresentation, AffectedSlides(i))
                        PPLibPlanPoint.SetTag(Globals.ThisAddIn.Application.ActivePresentation, AffectedSlides(i), datTimingForm.TimingProperties)
                    Next
                End If
                datTimingForm.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "PlanPoint")
        End Try
    End Sub

    Public Sub ShowHideIcon()
        On Error Resume Next
        ' Follows the toggle's current state. Any error is ignored, so a failed show or hide
        ' leaves the slides as they were.
        If Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked Then
            Call ShowIcon()
        Else
            Call HideIcon()
        End If
    End Sub
    Private Sub ShowIcon()
        Try
            Call ShowPPLogo()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub HideIcon()
        Try
            Call HidePPLogo()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowPPLogo()
        Try
            Dim oPres As PowerPoint.Presentation = Globals.ThisAddIn.Application.ActivePresentation
            Dim logo As String
            Dim v As String
            ' Nothing comes back when the add-in's registry value is missing, and then no icon is
            ' placed.
            v = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Microsoft\Office\" + "PowerPoint\Addins\PresentationPoint.PlanPoint", "Manifest", Nothing)

            If v IsNot Nothing Then
                ' The value names the manifest file, "file:///.../GARVETIX.vsto|vstolocal"; the
                ' bitmap sits in its folder.
                logo = IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(v.Split("|")(0)).LocalPath), "PlanPoint.bmp")
                If IO.File.Exists(logo) Then
                    ' Enabled slides get a visible icon and other slides lose theirs. A hidden
                    ' icon counts as absent, so on an enabled slide ShowLogo makes it visible
                    ' again instead of adding a second one.
                    For i As Integer = 1 To oPres.Slides.Count
                        If PPLibPlanPoint.PlanPointEnabled(oPres, i) Then
                            If Not ContainsPlanPointIcon(oPres.Slides(i)) Then
                                Call ShowLogo(oPres.Slides(i), logo)
                            End If
                        Else
                            If ContainsPlanPointIcon(oPres.Slides(i)) Then
                                Call DeletePlanPointIcon(oPres.Slides(i))
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ' Er wordt een plaatje toegevoegd en ingeregeld ?
    Private Sub ShowLogo(ByRef sl As PowerPoint.Slide, logo As String)
        ' Unhides every shape tagged PLANPOINTICON on the slide. Only when none exists does it
        ' insert the bitmap 75 points left of the slide edge, at its native size (-1 width and
        ' height), and tag it so later passes can find it.
        Try
            Dim shShape As PowerPoint.Shape
            Dim bFound As Boolean = False
            For s As Integer = 1 To sl.Shapes.Count
                shShape = sl.Shapes(s)
                For a As Integer = 1 To shShape.Tags.Count
                    If shShape.Tags.Name(a) = "PLANPOINTICON" Then
                        bFound = True
                        If shShape.Visible = MsoTriState.msoFalse Then
                            shShape.Visible = MsoTriState.msoTrue
                        End If
                    End If
                Next a
            Next s
            If Not bFound Then
                ' LinkToFile off with SaveWithDocument on embeds the picture, so the presentation
                ' keeps the icon without the bitmap file.
                shShape = sl.Shapes.AddPicture(FileName:=logo, LinkToFile:=MsoTriState.msoFalse, SaveWithDocument:=MsoTriState.msoTrue, Left:=-75, Top:=0, Width:=-1, Height:=-1)
                shShape.Tags.Add("PLANPOINTICON", "PLANPOINTICON")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes the icon from every slide where it is visible. Hidden icons fail
    ''' ContainsPlanPointIcon and are left in place.
    ''' </summary>
    Private Sub RemovePPLogo()
        Try
            Dim oPres As PowerPoint.Presentation = Globals.ThisAddIn.Application.ActivePresentation
            For i As Integer = 1 To oPres.Slides.Count
                If ContainsPlanPointIcon(oPres.Slides(i)) Then
                    Call DeletePlanPointIcon(oPres.Slides(i))
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Hides rather than deletes, so ShowLogo can later bring the same shape back. Only visible
    ''' icons are touched.
    ''' </summary>
    Private Sub HidePPLogo()
        Try
            Dim oPres As PowerPoint.Presentation = Globals.ThisAddIn.Application.ActivePresentation
            For i As Integer = 1 To oPres.Slides.Count
                If ContainsPlanPointIcon(oPres.Slides(i)) Then
                    Call HidePlanPointIcon(oPres.Slides(i))
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' True as soon as any slide of the active presentation has a visible icon. Any COM error
    ''' counts as no icons.
    ''' </summary>
    Private Function ContainsPlanPointIcons() As Boolean
        Try
            For i As Integer = 1 To Globals.ThisAddIn.Application.ActivePresentation.Slides.Count
                If ContainsPlanPointIcon(Globals.ThisAddIn.Application.ActivePresentation.Slides(i)) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only the first shape tagged PLANPOINTICON decides the answer: a hidden one returns False
    ''' even if another visible tagged shape follows.
    ''' </summary>
    Private Function ContainsPlanPointIcon(sl As PowerPoint.Slide) As Boolean
        Try
            Dim shShape As PowerPoint.Shape
            For s As Integer = 1 To sl.Shapes.Count
                shShape = sl.Shapes(s)
                For t As Integer = 1 To shShape.Tags.Count
                    If shShape.Tags.Name(t) = "PLANPOINTICON" Then
                        If shShape.Visible = MsoTriState.msoFalse Then
                            Return False
                        End If
                        Return True
                    End If
                Next
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes only the first tagged shape and stops at once. Continuing the loop after Delete
    ''' would index a Shapes collection that has shrunk.
    ''' </summary>
    Private Sub DeletePlanPointIcon(sl As PowerPoint.Slide)
        Try
            Dim shShape As PowerPoint.Shape
            For s As Integer = 1 To sl.Shapes.Count
                shShape = sl.Shapes(s)
                For t As Integer = 1 To shShape.Tags.Count
                    If shShape.Tags.Name(t) = "PLANPOINTICON" Then
                        shShape.Delete()
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Hides the first tagged shape on the slide and leaves any others as they are.
    ''' </summary>
    Private Sub HidePlanPointIcon(sl As PowerPoint.Slide)
        Try
            Dim shShape As PowerPoint.Shape
            For s As Integer = 1 To sl.Shapes.Count
                shShape = sl.Shapes(s)
                For t As Integer = 1 To shShape.Tags.Count
                    If shShape.Tags.Name(t) = "PLANPOINTICON" Then
                        shShape.Visible = MsoTriState.msoFalse
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub

    Public Sub checkForUpdate()
        On Error Resume Next
        Dim assemblyVersion As System.Version

        assemblyVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version()
        Dim sVersionNumber As String = assemblyVersion.Major.ToString + "." + assemblyVersion.Minor.ToString + "." + assemblyVersion.Build.ToString + "." + assemblyVersion.Revision.ToString
        PPLib.Website.CheckForUpdatesURL("GARVETIX", "EN", sVersionNumber)
    End Sub


    Public Sub Website()
        On Error Resume Next
        PPLib.Website.OpenCompanyWebsite(String.Empty)
    End Sub

    Public Sub About()
        On Error Resume Next
        With Globals.ThisAddIn.Application
            ' The licensing object is filled in before ShowAbout so the dialog shows this
            ' product's name and version.
            With PPLib.Licensing
                .password = "LICENSE_PASSWORD_PLACEHOLDER"
                .ProductCode = "GARVETIX"
                .ProductName = PPLib.ProgramName
                .ProductVersion = My.Application.Info.Version.ToString
                .Language = "EN"
            End With
            ' Passing the application window's Left, Top, Width and Height lets the dialog be
            ' placed relative to PowerPoint.
            PPLib.Licensing.ShowAbout(.Left, .Top, .Width, .Height, "EN", PPLib.OEMProductName, PPLib.OEMProductLongName, PPLib.OEMAboutImage, True, True, True, True, My.Application.Info.Copyright)
        End With
    End Sub

    Public Sub Help()
        On Error Resume Next
        Dim assemblyVersion As System.Version

        assemblyVersion = Reflection.Assembly.GetExecutingAssembly.GetName.Version()
        ' Same four-part version string as checkForUpdate, here sent with the support-page
        ' request.
        Dim sVersionNumber As String = assemblyVersion.Major.ToString + "." + assemblyVersion.Minor.ToString + "." + assemblyVersion.Build.ToString + "." + assemblyVersion.Revision.ToString
        PPLib.Website.OpenSupportPage("GARVETIX", "EN", sVersionNumber)
    End Sub

    Private Sub Application_NewPresentation(ByVal Pres As PowerPoint.Presentation) Handles Application.PresentationNew
        Try
            ' The timings button needs a selection in the active window. If ActiveWindow cannot be
            ' read, the Catch disables both buttons.
            If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type <> PowerPoint.PpSelectionType.ppSelectionNone Then
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
            Else
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            End If
            ' A new presentation defaults the target to slide 1, so ShowTimings has an index even
            ' before the user selects anything.
            ReDim AffectedSlides(1)
            AffectedSlides(1) = 1
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked = False
        Catch ex As Exception
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False

        End Try
    End Sub

    Private Sub Application_PresentationClose(ByVal Pres As PowerPoint.Presentation) Handles Application.PresentationClose
        Try
            ' After a close, the buttons follow whatever window is now active. When nothing is
            ' left to query, the Catch disables them.
            If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type <> PowerPoint.PpSelectionType.ppSelectionNone Then
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
            Else
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
            End If
        Catch ex As Exception
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
        End Try
    End Sub

    Private Sub Application_PresentationOpen(ByVal Pres As PowerPoint.Presentation) Handles Application.PresentationOpen
        Try
            If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type <> PowerPoint.PpSelectionType.ppSelectionNone Then
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
            Else
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
            End If
            ' As for a new presentation, slide 1 is the default target until the selection
            ' changes.
            ReDim AffectedSlides(1)
            AffectedSlides(1) = 1
            ' The toggle is checked only if some slide already shows a visible icon, so it matches
            ' the opened file.
            If ContainsPlanPointIcons() Then
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked = True
            Else
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked = False
            End If
        Catch ex As Exception
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
        End Try
    End Sub

    Private Sub Application_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow) Handles Application.SlideShowBegin
        ' Errors are skipped line by line, so a failure in one step, including one rethrown from
        ' FirstRun, does not stop the remaining steps or the timer start.
        On Error Resume Next
        Dim oSL As PowerPoint.Slide
        PPLib.Logging.LogMessageToFile("KXD Application_SlideShowBegin 1 ")
        PPLib.Logging.LogMessageToFile("KXD Application_SlideShowBegin 2 ")
        ' Captured before HidePPLogo and FirstRun change shapes or Hidden flags, so it reflects
        ' the file as the user left it.
        RunTimeSaveState = Wn.Presentation.Saved
        PPLib.Logging.LogMessageToFile("KXD Application_SlideShowBegin 3 ")
        ' Icons are hidden for the duration of the show and restored in SlideShowEnd when the
        ' toggle is checked.
        Call HidePPLogo()
        PPLib.Logging.LogMessageToFile("KXD Application_SlideShowBegin 4 ")
        PPLib.Logging.LogMessageToFile("SlideShowBegin of " + Wn.Presentation.FullName)
        For Each slide As PowerPoint.Slide In Wn.Presentation.Slides
            Dim slideinfo As String = PPLibPlanPoint.SlideSettings(Wn.Presentation, slide.SlideIndex)
            If slideinfo IsNot Nothing Then
                slideinfo = slideinfo.Replace(separator, "|")
                PPLib.Logging.LogMessageToFile("SlideInfo of slide " & slide.SlideIndex & " " & slideinfo)
            End If
        Next

        If PPLibPlanPoint.PlanPointEnabled(Globals.ThisAddIn.Application.ActivePresentation) Then
            ' The Saved flag was captured before the icons were hidden and before FirstRun changes
            ' any Hidden flags, so SlideShowEnd can mark the presentation saved again. That keeps
            ' scheduling from leaving the file looking edited.
            bSavedState = (RunTimeSaveState <> MsoTriState.msoFalse)
            ' Five minutes back from the current minute can never equal any Now.Minute value. For
            ' example, at minute 2 it becomes -3, so the first tick always does a full pass.
            LastMinute = Now.Minute - 5
            ' ReDim with Count gives Count + 1 elements, so SlideIndex values 1 to Count fit
            ' directly and element 0 stays unused.
            ReDim SlidesHidden(Wn.Presentation.Slides.Count)
            For Each oSL In Wn.Presentation.Slides
                SlidesHidden(oSL.SlideIndex) = oSL.SlideShowTransition.Hidden
            Next

            Call FirstRun()

            ' If the show starts on slide 1 and FirstRun has now hidden it, the show steps forward
            ' to the next slide.
            Select Case Wn.View.CurrentShowPosition
                Case Is > 0
                    If Wn.Presentation.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoTrue Then
                        PPLib.Logging.LogMessageToFile("SlideShowBegin view.next")
                        Wn.View.Next()
                    End If
            End Select

            ' The first tick comes one second after start. After that, ResetTimer aligns ticks to
            ' minute boundaries.
            tmrRun.AutoReset = False
            tmrRun.Interval = 1000
            tmrRun.Enabled = True
            tmrRun.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs one pass over all slides with ProcessSlide's last argument True. It repeats while COM
    ''' answers RPC_E_SERVERCALL_RETRYLATER, waiting 50 ms between tries. Any other error is logged
    ''' and rethrown.
    ''' </summary>
    Private Sub FirstRun()
        Dim ActiveRun As Boolean = True
        Do While ActiveRun
            Try
                Dim sDate As String

                ' Shared flags on clsPlanPoint, reset here and read after the pass. A slide
                ' without settings counts as visible here, and any other slide is left to
                ' ProcessSlide.
                PPLibPlanPoint.OneVisible = False
                PPLibPlanPoint.NewVisible = False
                For Each slide As PowerPoint.Slide In Globals.ThisAddIn.Application.ActivePresentation.Slides
                    sDate = PPLibPlanPoint.SlideSettings(Globals.ThisAddIn.Application.ActivePresentation, slide.SlideIndex)
                    If sDate IsNot Nothing Then
                        Call PPLibPlanPoint.ProcessSlide(Globals.ThisAddIn.Application.ActivePresentation, slide.SlideIndex, sDate, True)
                    Else
                        PPLibPlanPoint.OneVisible = True
                    End If
                Next

                ' When nothing is left to show, the timer stops and the show exits before the
                ' message box appears.
                If Not PPLibPlanPoint.OneVisible Then
                    tmrRun.Enabled = False
                    PPLib.Logging.LogMessageToFile("Slideshow is ended because there are no slides visible.")
                    Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.Exit()
                    MsgBox("Slideshow is ended because there are no slides visible.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "PlanPoint")
                End If

                ' Without a newly visible slide, the show moves to the first slide that is not
                ' hidden, unless it is already there.
                If Not PPLibPlanPoint.NewVisible Then
                    For Each sl As PowerPoint.Slide In Globals.ThisAddIn.Application.ActivePresentation.Slides
                        If sl.SlideShowTransition.Hidden = MsoTriState.msoFalse Then
                            Dim seenSlide = sl.SlideIndex
                            If seenSlide = Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.CurrentShowPosition Then
                                'do nothing, we're here
                            Else
                                Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.GotoSlide(seenSlide, MsoTriState.msoTrue)
                            End If
                            Exit For
                        End If
                    Next
                End If

                ActiveRun = False
            Catch ex As Exception
                ' The retry is picked by the message text, so only this busy reply loops and every
                ' other error ends the attempt.
                If ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER") Then
                    Threading.Thread.Sleep(50)
                Else
                    PPLib.Logging.LogMessageToFile("Error on firstrun: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Sub


    Private Sub Application_SlideShowEnd(ByVal Pres As PowerPoint.Presentation) Handles Application.SlideShowEnd
        On Error Resume Next
        Dim OneSlide As PowerPoint.Slide
        Dim OpenPres As String

        PPLib.Logging.LogMessageToFile("Slideshow ended")

        ' OpenPres keeps the full name of the first show window still running, or Nothing when
        ' none is left.
        If Globals.ThisAddIn.Application IsNot Nothing Then
            If Globals.ThisAddIn.Application.SlideShowWindows.Count > 0 Then
                OpenPres = Globals.ThisAddIn.Application.SlideShowWindows(1).Presentation.FullName
            End If
        End If

        ' The timer stops when no show remains or the remaining show belongs to the presentation
        ' that just ended. Another presentation's running show keeps it going.
        If OpenPres Is Nothing OrElse OpenPres = Pres.FullName Then
            tmrRun.Enabled = False
        End If
        PPLib.Logging.LogMessageToFile("PlanPointEnabled:" & PPLibPlanPoint.PlanPointEnabled(Globals.ThisAddIn.Application.ActivePresentation))
        If PPLibPlanPoint.PlanPointEnabled(Globals.ThisAddIn.Application.ActivePresentation) Then
            ' Puts back the Hidden flags saved by SlideShowBegin, indexed by SlideIndex, undoing
            ' everything scheduling hid or showed.
            For Each OneSlide In Pres.Slides
                OneSlide.SlideShowTransition.Hidden = SlidesHidden(OneSlide.SlideIndex)
            Next

            If Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked Then
                Call ShowPPLogo()
            End If

            ' Restoring Saved after the Hidden flags are reset keeps a show from leaving an
            ' unmodified file marked as changed.
            If bSavedState Then
                Pres.Saved = MsoTriState.msoTrue
            End If
        End If
    End Sub

    Private Sub Application_WindowSelectionChange(ByVal Sel As PowerPoint.Selection) Handles Application.WindowSelectionChange
        Try
            ' Only a slide selection resizes the array. With any other selection type the earlier
            ' slide indices are kept.
            If Sel.Type = PowerPoint.PpSelectionType.ppSelectionSlides Then
                ReDim AffectedSlides(Sel.SlideRange.Count)
            End If
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
            ' Both buttons are enabled only when the active presentation has at least one slide.
            If Globals.ThisAddIn.Application.ActivePresentation IsNot Nothing Then
                If Globals.ThisAddIn.Application.ActivePresentation.Slides.Count > 0 Then
                    Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
                    Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
                End If
            End If
            If Sel.Type = PowerPoint.PpSelectionType.ppSelectionSlides Then
                For I = 1 To Sel.SlideRange.Count
                    AffectedSlides(I) = Sel.SlideRange.Item(I).SlideIndex
                Next
            End If
        Catch ex As Exception
            ' On failure the array keeps just element 0, so it holds no slide indices.
            ReDim AffectedSlides(0)
        End Try
    End Sub

    ''' <summary>
    ''' Re-arms the one-shot timer to fire on the next minute boundary. For example, at 12:00:45 the
    ''' seconds give 60 - 45 = 15, so the interval is 15000 ms.
    ''' </summary>
    Private Sub ResetTimer()
        On Error Resume Next
        Dim iSecondsToNextMinute As Double
        iSecondsToNextMinute = 60 - DatePart(DateInterval.Second, Now)
        If iSecondsToNextMinute = 0 Then
            tmrRun.Interval = 1000 * 60
        Else
            tmrRun.Interval = 1000 * iSecondsToNextMinute
        End If

        tmrRun.Start()
    End Sub

    ''' <summary>
    ''' Runs once per tick on a thread-pool thread. COM busy replies are retried after 50 ms, other
    ''' errors are logged by the outer Catch, and Finally always re-arms the timer through
    ''' ResetTimer.
    ''' </summary>
    Private Sub tmrRun_Elapsed(sender As Object, e As ElapsedEventArgs) Handles tmrRun.Elapsed
        Dim sSettings As String
        Dim ActiveRun As Boolean = True
        Dim applyNextSlide As Boolean
        ' A show that has ended, by the user or by this add-in, is not planned any more.
        If Globals.ThisAddIn.Application.SlideShowWindows.Count = 0 Then Exit Sub
        Try
            Do While ActiveRun
                Try
                    tmrRun.Stop()
                    ' Set as a fallback interval; ResetTimer in Finally replaces it with the time
                    ' to the next minute.
                    tmrRun.Interval = 1000 * 60
                    ' Slides are evaluated at most once per clock minute. A tick that lands in the
                    ' same minute does nothing but reschedule.
                    If Now.Minute <> LastMinute Then
                        LastMinute = Now.Minute
                        PPLibPlanPoint.OneVisible = False
                        PPLibPlanPoint.NewVisible = False
                        For Each sl As PowerPoint.Slide In Globals.ThisAddIn.Application.ActivePresentation.Slides
                            ' A show that ends during the pass keeps the flags that SlideShowEnd put back.
                            If Globals.ThisAddIn.Application.SlideShowWindows.Count = 0 Then Exit Sub
                            ' Converting the tri-state to Boolean maps msoTrue (-1) to True and
                            ' msoFalse (0) to False, so the before and after states compare
                            ' directly.
                            Dim currhiddenstate As Boolean = CInt(sl.SlideShowTransition.Hidden)
                            sSettings = PPLibPlanPoint.SlideSettings(Globals.ThisAddIn.Application.ActivePresentation, sl.SlideIndex)

                            If sSettings IsNot Nothing Then
                                Call PPLibPlanPoint.ProcessSlide(Globals.ThisAddIn.Application.ActivePresentation, sl.SlideIndex, sSettings, False)
                            Else
                                PPLibPlanPoint.OneVisible = True
                            End If
                            Dim newhiddenstate As Boolean = CInt(sl.SlideShowTransition.Hidden)
                            ' A slide that was hidden and became visible during this pass makes
                            ' the show step forward once after the loop.
                            If currhiddenstate <> newhiddenstate Then
                                If newhiddenstate = False Then
                                    PPLib.Logging.LogMessageToFile("ApplyNextSlide")
                                    applyNextSlide = True
                                End If
                            End If
                        Next
                        If Not PPLibPlanPoint.OneVisible Then
                            PPLib.Logging.LogMessageToFile("Slideshow is ended because there are no slides visible.")
                            Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.Exit()
                            MsgBox("Slideshow is ended because there are no slides visible.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "PlanPoint")
                        End If
                        ' A non-zero high-priority slide wins: the show jumps there and the plain
                        ' step forward is cancelled.
                        If PPLibPlanPoint.NewVisible Then
                            Dim nextSlide As Double = PPLibPlanPoint.NextHighPrioritySlide(Globals.ThisAddIn.Application.ActivePresentation)
                            If Not (nextSlide = 0) Then
                                PPLib.Logging.LogMessageToFile("Timer NewVisible " & nextSlide)
                                Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.GotoSlide(nextSlide, MsoTriState.msoTrue)
                                applyNextSlide = False
                            End If
                        End If
                        If applyNextSlide = True Then
                            Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.Next()
                        End If
                    End If
                    ' Reached only when the pass finishes without an exception, which ends the
                    ' retry loop.
                    ActiveRun = False
                Catch ex As Exception
                    PPLib.Logging.LogMessageToFile("Timer error: " + ex.Message)
                    If ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER") Then
                        Threading.Thread.Sleep(50)
                    Else
                        ' Rethrown errors skip the retry and fall through to the outer Catch,
                        ' which logs them before Finally reschedules.
                        Throw ex
                    End If
                End Try
            Loop
        Catch ex As Exception
            PPLib.Logging.LogMessageToFile("Timer error: " + ex.Message)
        Finally
            ResetTimer()
        End Try

    End Sub

    Private Sub Application_SlideShowNextSlide(ByVal Wn As PowerPoint.SlideShowWindow) Handles Application.SlideShowNextSlide
        On Error Resume Next
        ' Only logs the new show position. Slide scheduling happens in the timer handler.
        Dim idx As Integer = Wn.View.CurrentShowPosition
        PPLib.Logging.LogMessageToFile("Next slide: " & idx)
    End Sub

End Class
