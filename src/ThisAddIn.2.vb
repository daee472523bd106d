' An older repeat of ThisAddIn.vb's own members, kept out of the build (see the README).
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Partial Public NotInheritable Class ThisAddIn

    ''' <summary>
    ''' Runs once at load and prepares everything the other members rely on. It points the ribbon
    ''' back at this instance and builds PPLib and then PPLibPlanPoint on top of it, in that order.
    ''' It logs the assembly and host versions, sorts the host into one of two version groups, and
    ''' switches off both ribbon buttons until a presentation or selection event turns them back on.
    ''' Any exception shows a message box and skips the remaining steps.
    ''' </summary>
    Private Sub ThisAddIn_Startup() Handles Me.Startup
        Try

            Dim ribbon As GARVETIX.Ribbon1
            Dim sversion As String

            ribbon = Globals.Ribbons.Ribbon1
            ribbon.EventHandler = Me
            ' Keeps only the major number: a host version of "16.0" gives "16", CInt gives 16, and
            ' the tab label is upper-cased. A version of "14.0" gives 14, which leaves the label
            ' unchanged.
            sversion = Globals.ThisAddIn.Application.Version.Split(".")(0)
            If CInt(sversion) >= 15 Then
                ribbon.TabPlanPoint.Label = ribbon.TabPlanPoint.Label.ToUpper
            End If

            ' PPLib must exist before PPLibPlanPoint is built from it and before the first logging
            ' call.
            PPLib = New PresentationPoint.Library.Application
            PPLib.Company = "PresentationPoint"
            PPLib.ProgramName = "PlanPoint"

            PPLib.Logging.LogDeleteThreshold = 15
            PPLibPlanPoint = New clsPlanPoint(PPLib)
            Dim aversion As System.Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version()
            Dim version As String = aversion.Major.ToString & "." & aversion.Minor.ToString & "." & aversion.Build.ToString & "." & aversion.Revision.ToString
            PPLib.Logging.LogMessageToFile("Starting " & System.Reflection.Assembly.GetExecutingAssembly.GetName.ToString & " " & version)

            PPLib.Logging.LogMessageToFile("PowerPoint version " & Globals.ThisAddIn.Application.Version.ToString)

            Dim iVers As String
            iVers = Globals.ThisAddIn.Application.Version
            iVers = iVers.Split(".")(0)
            ' Major versions 9, 10 and 11 select the older group, and every other number selects
            ' the 2007 group, including versions newer than 12.
            Select Case CInt(iVers)
                Case 9, 10, 11
                    _PowerPointVersion = PowerPointVersion.PowerPoint20002003
                Case Else
                    _PowerPointVersion = PowerPointVersion.PowerPoint2007
            End Select

            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "PlanPoint")
        End Try
    End Sub

    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        On Error Resume Next
        If FuncUsed Then
            Randomize()
            If Int(10 * Rnd() + 1) = 1 Then
                GoToURL("http://www.addin-vendor.example/software/free_addons/planpoint/exit.htm")
            End If
        End If
    End Sub

    'Timings
    Public Sub ShowTimings()
        ' Fills the dialog from the settings of the first affected slide. On OK, it rewrites the
        ' settings of every affected slide from index 1 up to the array's upper bound. Element 0
        ' is never read. If AffectedSlides has no element 1, the first access throws and the catch
        ' block shows the message box.
        Try
            Using frm As New frmTimings
                Dim slideIndex As Double

                frm.TimingProperties = PPLibPlanPoint.SlideSettings(Globals.ThisAddIn.Application.ActivePresentation, AffectedSlides(1))

                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    For slideIndex = 1 To UBound(AffectedSlides)
                        ' Each slide's existing tags are removed before the dialog's settings are
                        ' written to it, one slide at a time.
                        PPLibPlanPoint.RemoveTags(Globals.ThisAddIn.Application.ActivePresentation, AffectedSlides(slideIndex))
                        PPLibPlanPoint.SetTag(Globals.ThisAddIn.Application.ActivePresentation, AffectedSlides(slideIndex), frm.TimingProperties)
                    Next
                End If

                ' The form is closed here and then disposed at End Using.
                frm.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "PlanPoint")
        End Try
    End Sub

    'Show
    Public Sub ShowHideIcon()
        ' The toggle's Checked state alone decides between the two paths; errors from either path
        ' are ignored.
        On Error Resume Next
        If Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked Then
            ShowIcon()
        Else
            HideIcon()
        End If
    End Sub

    Private Sub ShowIcon()
        Try
            ShowPPLogo()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub HideIcon()
        Try
            HidePPLogo()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the icon bitmap beside the add-in manifest named in the registry, then brings every
    ''' slide into line. Slides that PPLibPlanPoint reports as enabled get a visible icon, and other
    ''' slides lose a visible one. The method exits without changes if the registry value or the
    ''' bitmap file is missing.
    ''' </summary>
    Private Sub ShowPPLogo()
        Try
            Dim pres As PowerPoint.Presentation
            Dim icon As String
            Dim s As String
            Dim i As Integer

            pres = Globals.ThisAddIn.Application.ActivePresentation

            s = "HKEY_CURRENT_USER\SOFTWARE\Microsoft\Office\PowerPoint\Addins\PresentationPoint.PlanPoint"
            ' GetValue returns Nothing when the key or the value does not exist, and then no slide
            ' is touched.
            icon = My.Computer.Registry.GetValue(s, "Manifest", Nothing)

            If Not icon Is Nothing Then
                ' The value names the manifest file; the bitmap sits in its folder.
                icon = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(New Uri(icon.Split("|")(0)).LocalPath), "PlanPoint.bmp")

                If Not System.IO.File.Exists(icon) Then Exit Sub

                For i = 1 To pres.Slides.Count
                    If PPLibPlanPoint.PlanPointEnabled(pres, i) Then
                        ' ContainsPlanPointIcon reports a hidden icon as absent, so a slide with a
                        ' hidden icon also reaches ShowLogo, which makes that icon visible again
                        ' rather than adding a second one.
                        If Not ContainsPlanPointIcon(pres.Slides(i)) Then
                            ShowLogo(pres.Slides(i), icon)
                        End If
                    Else
                        ' Because hidden icons count as absent, only a visible icon is deleted
                        ' from a slide that is not enabled.
                        If ContainsPlanPointIcon(pres.Slides(i)) Then
                            DeletePlanPointIcon(pres.Slides(i))
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scans the tags of every shape and makes any tagged shape visible. The bitmap is inserted
    ''' only when no tagged shape exists on the slide. With LinkToFile false and SaveWithDocument
    ''' true the picture is embedded, and its left edge sits 75 points left of the slide edge at top
    ''' 0.
    ''' </summary>
    Private Sub ShowLogo(ByRef sl As PowerPoint.Slide, ByVal logo As String)
        Try
            Dim sh As PowerPoint.Shape
            Dim i As Integer, t As Integer

            Dim SlideHasPPLogo As Boolean = False

            For i = 1 To sl.Shapes.Count
                sh = sl.Shapes(i)
                For t = 1 To sh.Tags.Count
                    If sh.Tags.Name(t) = "PLANPOINTICON" Then
                        SlideHasPPLogo = True
                        If sh.Visible = MsoTriState.msoFalse Then sh.Visible = MsoTriState.msoTrue
                    End If
                Next
            Next

            If Not SlideHasPPLogo Then
                sh = sl.Shapes.AddPicture(logo, MsoTriState.msoFalse, MsoTriState.msoTrue, -75, 0)
                ' This tag is the only way the other icon methods recognise the icon shape.
                sh.Tags.Add("PLANPOINTICON", "PLANPOINTICON")
            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the first visible icon from each slide of the active presentation; errors end the
    ''' loop silently.
    ''' </summary>
    Private Sub RemovePPLogo()
        Try
            Dim pres As PowerPoint.Presentation
            Dim i As Integer

            pres = Globals.ThisAddIn.Application.ActivePresentation

            For i = 1 To pres.Slides.Count
                If ContainsPlanPointIcon(pres.Slides(i)) Then
                    DeletePlanPointIcon(pres.Slides(i))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides icons rather than deleting them, so a later ShowLogo call can make the same shape
    ''' visible again.
    ''' </summary>
    Private Sub HidePPLogo()
        Try
            Dim pres As PowerPoint.Presentation
            Dim i As Integer

            pres = Globals.ThisAddIn.Application.ActivePresentation

            For i = 1 To pres.Slides.Count
                If ContainsPlanPointIcon(pres.Slides(i)) Then
                    HidePlanPointIcon(pres.Slides(i))
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at the first slide that has a visible icon. Any exception, such as having no
    ''' active presentation, counts as no icons.
    ''' </summary>
    Private Function ContainsPlanPointIcons() As Boolean
        Try
            Dim i As Integer
            For i = 1 To Globals.ThisAddIn.Application.ActivePresentation.Slides.Count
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
    ''' Decides on the first tagged shape it meets: False if that shape is hidden, True if it is
    ''' visible. Any later tagged shapes on the slide are not examined, and a slide with no tagged
    ''' shape gives False.
    ''' </summary>
    Private Function ContainsPlanPointIcon(ByVal sl As PowerPoint.Slide) As Boolean
        Try
            Dim sh As PowerPoint.Shape
            Dim i As Integer, t As Integer

            For i = 1 To sl.Shapes.Count
                sh = sl.Shapes(i)
                t = 1
                Do While t <= sh.Tags.Count
                    If sh.Tags.Name(t) = "PLANPOINTICON" Then
                        If sh.Visible = MsoTriState.msoFalse Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                    t = t + 1
                Loop
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes only the first tagged shape and exits at once, so the loop never continues over a
    ''' shape collection whose count has just dropped.
    ''' </summary>
    Private Sub DeletePlanPointIcon(ByVal sl As PowerPoint.Slide)
        Try
            Dim sh As PowerPoint.Shape
            Dim i As Integer, t As Integer
            For i = 1 To sl.Shapes.Count
                sh = sl.Shapes(i)
                For t = 1 To sh.Tags.Count
                    If sh.Tags.Name(t) = "PLANPOINTICON" Then
                        sh.Delete()
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hides only the first tagged shape on the slide.
    ''' </summary>
    Private Sub HidePlanPointIcon(ByVal sl As PowerPoint.Slide)
        Try
            Dim sh As PowerPoint.Shape
            Dim i As Integer, t As Integer
            For i = 1 To sl.Shapes.Count
                sh = sl.Shapes(i)
                For t = 1 To sh.Tags.Count
                    If sh.Tags.Name(t) = "PLANPOINTICON" Then
                        sh.Visible = MsoTriState.msoFalse
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    'About
    Public Sub checkForUpdate()
        ' Errors are ignored. The version string goes out with a fixed product code and the
        ' language code "EN".
        On Error Resume Next
        Dim version As String
        Dim aversion As System.Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version()
        version = aversion.Major.ToString & "." & aversion.Minor.ToString & "." & aversion.Build.ToString & "." & aversion.Revision.ToString

        PPLib.Website.CheckForUpdatesURL("GARVETIX", "EN", version)
    End Sub

    'www
    Public Sub Website()
        On Error Resume Next
        PPLib.Website.OpenCompanyWebsite("")
    End Sub

    'Help/Support
    Public Sub Help()
        On Error Resume Next
        Dim version As String
        Dim aversion As System.Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version()
        version = aversion.Major.ToString & "." & aversion.Minor.ToString & "." & aversion.Build.ToString & "." & aversion.Revision.ToString

        PPLib.Website.OpenSupportPage("GARVETIX", "EN", version)
    End Sub

#Region "Ribbon"

    ''' <summary>
    ''' For a new presentation, the timing button follows whether the active window has a selection.
    ''' AffectedSlides is reset to a single entry pointing at slide 1, so ShowTimings has a target.
    ''' The icon toggle is enabled and unchecked because a new presentation holds no icons. If
    ''' anything fails, for example when there is no active window, both buttons are switched off.
    ''' </summary>
    Private Sub Application_NewPresentation(ByVal Pres As PowerPoint.Presentation)
        Try
            If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type <> PowerPoint.PpSelectionType.ppSelectionNone Then
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
            Else
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            End If
            ReDim AffectedSlides(1)
            AffectedSlides(1) = 1
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked = False
        Catch ex As Exception
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' After a close, both buttons follow whether the active window that remains has a selection; a
    ''' failure switches both off.
    ''' </summary>
    Private Sub Application_PresentationClose(ByVal Pres As PowerPoint.Presentation)
        Try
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

    ''' <summary>
    ''' Enables the buttons like PresentationClose does, points AffectedSlides at slide 1, and
    ''' checks the icon toggle only when some slide already shows a visible icon.
    ''' </summary>
    Private Sub Application_PresentationOpen(ByVal Pres As PowerPoint.Presentation)
        Try

            If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type <> PowerPoint.PpSelectionType.ppSelectionNone Then
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
            Else
                Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
                Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False
            End If
            ReDim AffectedSlides(1)
            AffectedSlides(1) = 1
            ' Both branches enable the toggle; they differ only in Checked.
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

#End Region

#Region "Timer"

    ''' <summary>
    ''' Records the saved state, hides the icons and logs each slide's settings. When PPLibPlanPoint
    ''' reports the presentation as enabled, it snapshots every slide's Hidden flag, runs the first
    ''' scheduling pass, skips the opening slide if that pass hid it, and starts the per-minute
    ''' timer.
    ''' </summary>
    Private Sub Application_SlideShowBegin(ByVal Wn As PowerPoint.SlideShowWindow)
        On Error Resume Next

        ' Read before HidePPLogo alters shapes, so it reflects the presentation as the user left
        ' it.
        RunTimeSaveState = Wn.Presentation.Saved

        HidePPLogo()

        PPLib.Logging.LogMessageToFile("SlideShowBegin of " & Wn.Presentation.FullName)

        'Log PlanPoint settings
        Dim si As String, s As PowerPoint.Slide
        For Each s In Wn.Presentation.Slides
            si = PPLibPlanPoint.SlideSettings(Wn.Presentation, s.SlideIndex)
            PPLib.Logging.LogMessageToFile("SlideInfo of slide " & s.SlideIndex & " " & si)
        Next

        If PPLibPlanPoint.PlanPointEnabled(Globals.ThisAddIn.Application.ActivePresentation) Then
            ' Records whether the presentation was saved before the icons were hidden and the
            ' schedule toggles Hidden flags, so the dirty flag can be cleared again at the end.
            bSavedState = CBool(RunTimeSaveState)
            ' Five minutes back can never match the current minute a second later, so the first
            ' timer tick always runs a full pass.
            LastMinute = Now.Minute - 5
            NotFirstTime = False
            Dim sl As PowerPoint.Slide
            ' Sized to the slide count so indexes 1 to Count match SlideIndex; element 0 stays
            ' unused.
            ReDim SlidesHidden(Wn.Presentation.Slides.Count)
            For Each sl In Wn.Presentation.Slides
                SlidesHidden(sl.SlideIndex) = sl.SlideShowTransition.Hidden
            Next
            FirstRun()

            If Wn.Presentation.Slides(Wn.View.CurrentShowPosition).SlideShowTransition.Hidden = MsoTriState.msoTrue Then
                PPLib.Logging.LogMessageToFile("SlideShowBegin view.next")
                Wn.View.Next()
            End If

            ' With AutoReset False the timer fires once after one second, and each tick re-arms it
            ' through ResetTimer.
            tmrRun.AutoReset = False
            tmrRun.Interval = 1000
            tmrRun.Enabled = True
            tmrRun.Start()
        End If

    End Sub

    ''' <summary>
    ''' Runs the initial scheduling pass over every slide with the final argument True, after
    ''' clearing the OneVisible and NewVisible flags that ProcessSlide sets. If no slide stays
    ''' visible, it stops the timer, ends the show and tells the user. Any error jumps to the empty
    ''' handler and ends the pass silently.
    ''' </summary>
    Private Sub FirstRun()
        On Error GoTo ErrorHandler

        Dim n() As Object
        ReDim n(Globals.ThisAddIn.Application.ActivePresentation.Slides.Count)
        Dim Hiddens() As Object
        ReDim Hiddens(Globals.ThisAddIn.Application.ActivePresentation.Slides.Count)
        Dim t As String
        Dim sl As PowerPoint.Slide
        Dim tmpSlideNum As Integer
        Dim tmpSlide As PowerPoint.Slide
        PPLibPlanPoint.OneVisible = False
        PPLibPlanPoint.NewVisible = False
        For Each sl In Globals.ThisAddIn.Application.ActivePresentation.Slides
            t = PPLibPlanPoint.SlideSettings(Globals.ThisAddIn.Application.ActivePresentation, sl.SlideIndex)
            PPLibPlanPoint.ProcessSlide(Globals.ThisAddIn.Application.ActivePresentation, sl.SlideIndex, t, True)
        Next

        If Not PPLibPlanPoint.OneVisible Then
            tmrRun.Enabled = False
            Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.Exit()
            MsgBox("Slideshow is ended because there are no slides visible.", MsgBoxStyle.Information, "PlanPoint")
        End If

        ' When no slide newly became visible, the show moves to the lowest-index unhidden slide
        ' unless it is already there. For example, if slides 1 and 2 are hidden, slide 3 is
        ' visible and the show is at 1, it goes to slide 3. Both branches exit the loop, so only
        ' that first unhidden slide is considered.
        If Not PPLibPlanPoint.NewVisible Then
            For Each tmpSlide In Globals.ThisAddIn.Application.ActivePresentation.Slides
                If tmpSlide.SlideShowTransition.Hidden = MsoTriState.msoFalse Then
                    tmpSlideNum = tmpSlide.SlideIndex
                    If tmpSlideNum = Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.CurrentShowPosition Then
                        Exit For
                    Else
                        Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.GotoSlide(tmpSlideNum, Microsoft.Office.Core.MsoTriState.msoTrue)
                        Exit For
                    End If
                End If
            Next
        End If
        Exit Sub
ErrorHandler:

    End Sub

    ''' <summary>
    ''' Stops the timer when no slide-show window remains or when the first remaining show belongs
    ''' to this presentation, so another presentation's show keeps it running. PresName stays
    ''' Nothing when no show windows are left. For an enabled presentation it restores the Hidden
    ''' flags from the snapshot, redraws the icons if the toggle is checked, and marks the
    ''' presentation saved if it was saved when the show began.
    ''' </summary>
    Private Sub Application_SlideShowEnd(ByVal Pres As PowerPoint.Presentation)
        On Error Resume Next
        Dim PresName As String
        Dim s As PowerPoint.Slide

        PPLib.Logging.LogMessageToFile("Slideshow ended")

        If Not Globals.ThisAddIn.Application Is Nothing Then
            If Globals.ThisAddIn.Application.SlideShowWindows.Count > 0 Then
                PresName = Globals.ThisAddIn.Application.SlideShowWindows(1).Presentation.FullName
            End If
        End If

        If PresName Is Nothing Then
            tmrRun.Enabled = False
        ElseIf PresName = Pres.FullName Then
            tmrRun.Enabled = False
        End If

        PPLib.Logging.LogMessageToFile("PlanPointEnabled:" & PPLibPlanPoint.PlanPointEnabled(Globals.ThisAddIn.Application.ActivePresentation))

        If PPLibPlanPoint.PlanPointEnabled(Globals.ThisAddIn.Application.ActivePresentation) Then
            For Each s In Pres.Slides
                s.SlideShowTransition.Hidden = SlidesHidden(s.SlideIndex)
            Next

            If Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Checked Then
                ShowPPLogo()
            End If

            ' This only ever sets Saved to true; a presentation that was already unsaved keeps its
            ' unsaved state.
            If bSavedState Then
                Pres.Saved = MsoTriState.msoTrue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disables both buttons first and re-enables them only when an active presentation has at
    ''' least one slide. For a slide selection it resizes AffectedSlides to the selection count and
    ''' stores each selected slide's index from element 1, so selecting slides 2 and 5 gives entries
    ''' 1 and 2 holding 2 and 5. Other selection types keep the previous array. On error the array
    ''' keeps only element 0.
    ''' </summary>
    Private Sub Application_WindowSelectionChange(ByVal Sel As PowerPoint.Selection)
        Try
            If Sel.Type = PowerPoint.PpSelectionType.ppSelectionSlides Then
                ReDim AffectedSlides(Sel.SlideRange.Count)
            End If
            Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = False
            Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = False

            If Globals.ThisAddIn.Application.ActivePresentation IsNot Nothing Then
                If Globals.ThisAddIn.Application.ActivePresentation.Slides.Count > 0 Then
                    Globals.Ribbons.Ribbon1.ButtonTimings.Enabled = True
                    Globals.Ribbons.Ribbon1.ToggleButtonShowIcon.Enabled = True
                End If
            End If

            If Sel.Type = PowerPoint.PpSelectionType.ppSelectionSlides Then
                Dim i As Integer
                For i = 1 To Sel.SlideRange.Count
                    AffectedSlides(i) = Sel.SlideRange.Item(i).SlideIndex
                Next
            End If
        Catch ex As Exception
            ReDim AffectedSlides(0)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the next tick for the start of the next minute. At second 45, secs is 15 and the
    ''' interval is 15000 ms; at second 0, secs is 60 and the interval is 60000 ms.
    ''' </summary>
    Private Sub ResetTimer()
        On Error Resume Next
        Dim secs As Double
        secs = 60 - DatePart(DateInterval.Second, Now(), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

        If secs = 0 Then
            tmrRun.Interval = 60000
        Else
            tmrRun.Interval = secs * 1000
        End If
        tmrRun.Start()
    End Sub

    ''' <summary>
    ''' Each tick stops the timer and, once per new minute, re-evaluates every slide with the final
    ''' argument False. It then ends the show if nothing is visible, jumps to the slide returned by
    ''' NextHighPrioritySlide when a slide newly became visible, and advances if a hidden slide was
    ''' revealed. When no show window remains, the method returns without re-arming, which lets the
    ''' timer lapse.
    ''' </summary>
    Private Sub tmrRun_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrRun.Elapsed
        Dim MustNext As Boolean

        ' A show that has ended, by the user or by this add-in, is not planned any more.
        If Globals.ThisAddIn.Application.SlideShowWindows.Count = 0 Then Exit Sub
        On Error GoTo ErrorHandler

        tmrRun.Stop()
        tmrRun.Interval = 60000

        Dim t As String
        Dim sl As PowerPoint.Slide
        Dim ds() As Object
        Dim ds2() As Object
        Dim sth As Boolean
        Dim snh As Boolean

        ' ResetTimer aligns ticks to minute starts, and this check keeps an early or repeated tick
        ' within the same minute from running the pass twice.
        If Now.Minute <> LastMinute Then
            If Not NotFirstTime Then
                ReDim ds2(Globals.ThisAddIn.Application.ActivePresentation.Slides.Count)
                ReDim ds(Globals.ThisAddIn.Application.ActivePresentation.Slides.Count)
            End If

            LastMinute = Now.Minute
            PPLibPlanPoint.OneVisible = False
            PPLibPlanPoint.NewVisible = False

            For Each sl In Globals.ThisAddIn.Application.ActivePresentation.Slides
                ' A show that ends during the pass keeps the flags that SlideShowEnd put back.
                If Globals.ThisAddIn.Application.SlideShowWindows.Count = 0 Then Exit Sub
                sth = sl.SlideShowTransition.Hidden

                t = PPLibPlanPoint.SlideSettings(Globals.ThisAddIn.Application.ActivePresentation, sl.SlideIndex)

                PPLibPlanPoint.ProcessSlide(Globals.ThisAddIn.Application.ActivePresentation, sl.SlideIndex, t, False)

                snh = sl.SlideShowTransition.Hidden
                ' Only a change from hidden to visible sets MustNext; a slide that becomes hidden
                ' does not.
                If sth <> snh Then
                    If Not snh Then
                        PPLib.Logging.LogMessageToFile("ApplyNextSlide")
                        MustNext = True
                    End If
                End If
            Next

            If Not PPLibPlanPoint.OneVisible Then
                Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.Exit()
                MsgBox("Slideshow is ended because there are no slides visible.", MsgBoxStyle.Information, "PlanPoint")
            End If

            If PPLibPlanPoint.NewVisible Then
                Dim nVisible As Double
                nVisible = PPLibPlanPoint.NextHighPrioritySlide(Globals.ThisAddIn.Application.ActivePresentation)
                ' A result of 0 means there is no target slide; otherwise the value is used as the
                ' slide index for GotoSlide.
                If nVisible <> 0 Then
                    PPLib.Logging.LogMessageToFile("Timer NewVisible " & CInt(PPLibPlanPoint.NextHighPrioritySlide(Globals.ThisAddIn.Application.ActivePresentation)))
                    Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.GotoSlide(PPLibPlanPoint.NextHighPrioritySlide(Globals.ThisAddIn.Application.ActivePresentation), Microsoft.Office.Core.MsoTriState.msoTrue)
                End If
            End If

            ' Runs after any GotoSlide above, so Next moves on from wherever that call left the
            ' view.
            If MustNext Then
                Globals.ThisAddIn.Application.ActivePresentation.SlideShowWindow.View.Next()
            End If

        End If
        ' Set after the first full minute pass, so the arrays above are sized only on that first
        ' pass.
        NotFirstTime = True

' Normal completion falls through to this label as well, so both the success path and the error
' path re-arm the timer.
ErrorHandler:
        ResetTimer()
    End Sub

#End Region

End Class
