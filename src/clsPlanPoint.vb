' Hides and unhides slides of a PowerPoint presentation according to schedule settings kept in a
' slide tag whose name starts with the product name. SetTag writes those settings, SlideSettings
' reads them back, RemoveTags deletes them, and the PlanPointEnabled overloads test whether any
' slide, or one given slide, carries them. ProcessSlide splits a slide's settings on line feeds
' and checks them against the current clock: date range, time window, weekday and exact start. It
' then hides or unhides the slide and may move a running show past a slide that has just been
' hidden. Every method except ProcessSlide wraps its PowerPoint calls in a loop that sleeps 50 ms
' and retries when the error message contains RPC_E_SERVERCALL_RETRYLATER, and otherwise logs and
' rethrows.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class clsPlanPoint
    Const ccLongProductName As String = "PlanPoint"
    ''' <summary>
    ''' Library object whose logger receives every error and advanced-logging message; it is set
    ''' once by the constructor.
    ''' </summary>
    Dim pplib As PresentationPoint.Library.Application
    ''' <summary>
    ''' Separates the settings fields inside a tag value, so a value read by SlideSettings must be
    ''' split on a line feed.
    ''' </summary>
    Dim separator As String = vbLf

    ''' <summary>
    ''' This class only ever sets OneVisible and NewVisible to True and never clears them, so the
    ''' caller must reset them between passes.
    ''' </summary>
    Public OneVisible As Boolean
    Public NewVisible As Boolean
    ''' <summary>
    ''' Defaults to True, so ProcessSlide logs the raw settings and a letter from A to H for each
    ''' decision branch it takes.
    ''' </summary>
    Public WithAdvancedLogging As Boolean = True

    Public Sub New(ByVal Value As PresentationPoint.Library.Application)
        pplib = Value
    End Sub

    ''' <summary>
    ''' Scans every slide's tags and returns True at the first tag name that begins with the product
    ''' name. If no slide has such a tag, the loop ends and the function returns the default False.
    ''' </summary>
    Public Function PlanPointEnabled(ByVal Presentation As PowerPoint.Presentation) As Boolean
        Dim i As Short

        Dim ThisSlide As PowerPoint.Slide

        Dim Ready As Boolean = False
        ' Ready is set only after a complete scan, so a busy-server error restarts the scan from
        ' the first slide.
        Do Until Ready
            Try
                For Each ThisSlide In Presentation.Slides
                    With ThisSlide
                        For i = 1 To .Tags.Count
                            ' PowerPoint reports tag names in uppercase, so the prefix is compared
                            ' with the uppercased constant and any tag whose name only begins with
                            ' the product name also matches.
                            If Left$(.Tags.Name(i), Len(ccLongProductName)) = UCase$(ccLongProductName) Then
                                Return True
                            End If
                        Next
                    End With
                Next
                Ready = True
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("PlanPointEnabled error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Function

    ''' <summary>
    ''' Does the same check as the overload above, but for the one slide at SlideIndex, which is
    ''' 1-based as the Slides collection requires.
    ''' </summary>
    Public Function PlanPointEnabled(ByVal Presentation As PowerPoint.Presentation, ByVal SlideIndex As Integer) As Boolean
        Dim i As Short

        Dim ThisSlide As PowerPoint.Slide

        Dim Ready As Boolean = False
        Do Until Ready
            Try
                ThisSlide = Presentation.Slides.Item(SlideIndex)
                With ThisSlide
                    For i = 1 To .Tags.Count
                        If Left$(.Tags.Name(i), Len(ccLongProductName)) = UCase$(ccLongProductName) Then
                            Return True
                        End If
                    Next
                End With
                Ready = True
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("PlanPointEnabled error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Function


    ''' <summary>
    ''' An empty s does not clear the tag: it unhides the slide instead and leaves any stored
    ''' settings in place. Otherwise s is stored under the product-name tag, and Tags.Add replaces
    ''' an existing value with the same name.
    ''' </summary>
    Public Sub SetTag(ByVal Presentation As PowerPoint.Presentation, ByVal SlideIndex As Double, ByVal s As String)
        Dim ThisSlide As PowerPoint.Slide
        Dim Ready As Boolean = True

        Do While Ready
            Try
                ThisSlide = Presentation.Slides.Item(SlideIndex)
                If (Len(s) = 0) Then
                    ThisSlide.SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse
                Else
                    ThisSlide.Tags.Add(ccLongProductName, s)
                End If
                ThisSlide = Nothing
                Ready = False
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("SetTag error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Sub


    ''' <summary>
    ''' Deletes every tag on the slide whose name begins with the product name.
    ''' </summary>
    Public Sub RemoveTags(ByVal Presentation As PowerPoint.Presentation, ByVal SlideIndex As Double)
        Dim i As Short
        Dim ThisTagCollection As PowerPoint.Tags
        Dim Ready As Boolean = True

        Do While Ready
            Try
                ThisTagCollection = Presentation.Slides.Item(SlideIndex).Tags
                With ThisTagCollection
                    ' Walks from the last index down to the first, so deleting a tag does not
                    ' shift the indices that are still to be visited.
                    For i = .Count To 1 Step -1
                        If Left$(.Name(i), Len(ccLongProductName)) = UCase$(ccLongProductName) Then
                            .Delete(.Name(i))
                        End If
                    Next i
                End With
                ThisTagCollection = Nothing
                Ready = False
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("RemoveTags error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Sub


    ''' <summary>
    ''' Returns the value of the first matching tag, or Nothing when the slide has none. The loop
    ''' ends only through a Return or a rethrown error.
    ''' </summary>
    Public Function SlideSettings(ByRef Presentation As PowerPoint.Presentation, ByVal SlideIndex As Integer) As String
        Dim i As Short
        Dim ThisTagCollection As PowerPoint.Tags

        Dim Ready As Boolean = True
        Do While Ready
            Try
                ThisTagCollection = Presentation.Slides.Item(SlideIndex).Tags
                With ThisTagCollection
                    For i = 1 To .Count
                        If Left$(.Name(i), Len(ccLongProductName)) = UCase$(ccLongProductName) Then
                            Return .Value(i)
                        End If
                    Next i
                End With
                ThisTagCollection = Nothing
                Return Nothing
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("SlideSettings error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Function


    ''' <summary>
    ''' Decides whether one slide should be visible now and applies the result. On Error Resume Next
    ''' means a malformed field or a failed call does not stop the method: the next statement runs,
    ''' and any variable left unassigned keeps its default (False, or the minimum Date).
    ''' </summary>
    Public Sub ProcessSlide(ByVal Presentation As PowerPoint.Presentation, ByVal SlideIndex As Integer, ByVal Settings As String, ByVal AsFirstRun As Boolean)
        Dim VisibilityOfExtendedSettings As Boolean
        Dim ResetSlide As Boolean
        On Error Resume Next
        If WithAdvancedLogging Then
            pplib.Logging.LogMessageToFile("Advanced logging settings: " + Settings.ToString)
        End If
        ' Field order is 0 start date, 1 end date, 2 use date, 3 use time, 4 start time, 5 end
        ' time, 6 every day, 7 use weekdays, 8 to 14 Monday to Sunday, 15 high priority and 16
        ' start exactly.
        Dim ArrayOfSettings() As String = Split(Settings, separator)
        Dim StartDate As Date
        Dim EndDate As Date
        Dim UseDate As Boolean
        Dim UseTimeSettings As Boolean
        Dim StartTime As Date
        Dim EndTime As Date
        Dim HighPriority As Boolean
        Dim Sunday As Boolean
        Dim Monday As Boolean
        Dim Tuesday As Boolean
        Dim Wednesday As Boolean
        Dim Thursday As Boolean
        Dim Friday As Boolean
        Dim Saturday As Boolean
        Dim UseDayOfWeek As Boolean
        Dim EveryDay As Boolean
        Dim StartExactly As Boolean

        ' An empty Settings string means the slide is not scheduled: it counts as visible for
        ' OneVisible, and its Hidden state is not changed.
        If Len(Settings) > 0 Then
            ' Dates come either as eight digits MMDDYYYY, split by fixed offsets into month, day
            ' and year, or as any string CDate can parse under the current culture.
            If IsNumeric(ArrayOfSettings(0)) Then
                Dim tmpMonth As Integer
                tmpMonth = ArrayOfSettings(0).Substring(0, 2)
                Dim tmpDay As Integer
                tmpDay = ArrayOfSettings(0).Substring(2, 2)
                Dim tmpYear As Integer
                tmpYear = ArrayOfSettings(0).Substring(4, 4)
                StartDate = New Date(tmpYear, tmpMonth, tmpDay)
                tmpMonth = ArrayOfSettings(1).Substring(0, 2)
                tmpDay = ArrayOfSettings(1).Substring(2, 2)
                tmpYear = ArrayOfSettings(1).Substring(4, 4)
                EndDate = New Date(tmpYear, tmpMonth, tmpDay)
            Else
                StartDate = CDate(ArrayOfSettings(0))
                EndDate = CDate(ArrayOfSettings(1))
            End If

            UseDate = CBool(ArrayOfSettings(2))
            UseTimeSettings = CBool(ArrayOfSettings(3))
            StartTime = CDate(ArrayOfSettings(4))
            EndTime = CDate(ArrayOfSettings(5))
            EveryDay = CBool(ArrayOfSettings(6))
            UseDayOfWeek = CBool(ArrayOfSettings(7))
            Monday = CBool(ArrayOfSettings(8))
            Tuesday = CBool(ArrayOfSettings(9))
            Wednesday = CBool(ArrayOfSettings(10))
            Thursday = CBool(ArrayOfSettings(11))
            Friday = CBool(ArrayOfSettings(12))
            Saturday = CBool(ArrayOfSettings(13))
            Sunday = CBool(ArrayOfSettings(14))
            HighPriority = CBool(ArrayOfSettings(15))
            StartExactly = CBool(ArrayOfSettings(16))
        Else
            OneVisible = True
            Exit Sub
        End If


        If Len(Settings) > 0 Then
            ' EndDate has no time part, so adding 86399 seconds moves the limit to 23:59:59 of the
            ' end day and makes the whole end day count. StartDate is midnight of the first day.
            If (Now >= StartDate And Now <= DateAdd(DateInterval.Second, 86399, EndDate)) Then
                VisibilityOfExtendedSettings = True
                If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: A ")
            End If

            If VisibilityOfExtendedSettings Then
                If UseTimeSettings Then
                    ' Each side is turned into a long-time string and parsed back, so only the
                    ' time of day is compared. The start is inclusive and the end exclusive: with
                    ' 08:00 to 17:00, the slide passes at 16:59:59 and fails at 17:00:00.
                    If CDate(Now.ToString("T")) >= CDate(Format(StartTime, "long time")) And CDate(Now.ToString("T")) < CDate(Format(EndTime, "long time")) Then
                        VisibilityOfExtendedSettings = True
                        If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: B ")
                    Else
                        ' The strict end test would rule out the final minute of the day, so an
                        ' end time of exactly 11:59 PM keeps the slide visible throughout 23:59.
                        If EndTime = #11:59:00 PM# Then
                            If Now.Hour = 23 And Now.Minute = 59 Then
                            Else
                                VisibilityOfExtendedSettings = False
                                If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: C ")
                            End If
                        Else
                            VisibilityOfExtendedSettings = False
                            If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: D ")
                        End If
                    End If
                Else
                    VisibilityOfExtendedSettings = True
                    If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: E ")
                End If
            End If


            If VisibilityOfExtendedSettings Then
                ' Fields 8 to 14 hold the day flags, so the current weekday alone decides
                ' visibility, and the every-day flag read earlier plays no part here.
                If UseDayOfWeek Then
                    Select Case Now.DayOfWeek
                        Case DayOfWeek.Sunday
                            VisibilityOfExtendedSettings = Sunday
                        Case DayOfWeek.Monday
                            VisibilityOfExtendedSettings = Monday
                        Case DayOfWeek.Tuesday
                            VisibilityOfExtendedSettings = Tuesday
                        Case DayOfWeek.Wednesday
                            VisibilityOfExtendedSettings = Wednesday
                        Case DayOfWeek.Thursday
                            VisibilityOfExtendedSettings = Thursday
                        Case DayOfWeek.Friday
                            VisibilityOfExtendedSettings = Friday
                        Case DayOfWeek.Saturday
                            VisibilityOfExtendedSettings = Saturday
                    End Select
                Else
                    VisibilityOfExtendedSettings = True
                End If
            End If


            If VisibilityOfExtendedSettings = True Then
                ' With StartExactly set, the slide passes only during a single second of the day:
                ' the start time when time settings are used, or midnight when they are not.
                If StartExactly Then
                    If UseTimeSettings Then
                        ' The match is to the second on the long-time string, so the slide is
                        ' spared only if this runs during that exact second. Otherwise the slide
                        ' is hidden, or stays hidden if it already is.
                        If Now.ToString("T") = StartTime.ToString("T") Then
                            'Go Ahead!
                        Else
                            ' The F message is logged only when the slide is not already hidden,
                            ' so an already-hidden slide does not repeat it on every pass.
                            If Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden <> Microsoft.Office.Core.MsoTriState.msoTrue Then
                                If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: F ")
                            End If
                            VisibilityOfExtendedSettings = False
                        End If
                    Else
                        ' With no time window, midnight stands in as the exact start second, and
                        ' it is compared with the same long-time format.
                        Dim Midnight As Date = #12:00:00 AM#
                        If Now.ToString("T") = Midnight.ToString("T") Then
                            'Go Ahead!
                        Else
                            If Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden <> Microsoft.Office.Core.MsoTriState.msoTrue Then
                                If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: F ")
                            End If
                            VisibilityOfExtendedSettings = False
                        End If
                    End If
                End If
            End If


            If VisibilityOfExtendedSettings Then
                If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: G ")
                OneVisible = True
                ' ResetSlide is passed by reference and is set only when the helper actually
                ' changes the Hidden state.
                SetHiddenToFalse(Presentation, SlideIndex, HighPriority, ResetSlide)
            Else
                If WithAdvancedLogging Then pplib.Logging.LogMessageToFile("Advanced logging: H ")
                SetHiddenToTrue(Presentation, SlideIndex, ResetSlide)
            End If


            ' On a first run the show is never advanced; on later runs it is advanced only when
            ' this call changed a Hidden flag.
            If AsFirstRun = False Then
                If ResetSlide = True Then
                    Nextslide(Presentation)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires a running slide show. If the slide at the current show position is now hidden,
    ''' View.Next moves past it; otherwise nothing happens.
    ''' </summary>
    Private Sub Nextslide(ByRef Presentation As PowerPoint.Presentation)
        Dim Ready As Boolean = True
        Do While Ready
            Try
                If Presentation.Slides.Item(Presentation.SlideShowWindow.View.CurrentShowPosition).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoTrue Then
                    pplib.Logging.LogMessageToFile("ProcessSlide ResetSlide View.next")
                    Presentation.SlideShowWindow.View.Next()
                End If
                Ready = False
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("Nextslide error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Unhides the slide only when Hidden is anything other than msoFalse. It raises NewVisible
    ''' only in that case and only for a high-priority slide, so a slide that was already visible
    ''' never raises it.
    ''' </summary>
    Private Sub SetHiddenToFalse(ByRef Presentation As PowerPoint.Presentation, ByRef slideindex As Integer, ByRef chkHighPriority As Boolean, ByRef ResetSlide As Boolean)
        Dim Ready As Boolean = True
        Do While Ready
            Try
                If Presentation.Slides.Item(slideindex).SlideShowTransition.Hidden <> Microsoft.Office.Core.MsoTriState.msoFalse Then
                    If chkHighPriority Then
                        NewVisible = True
                    End If
                    pplib.Logging.LogMessageToFile("ProcessSlide set hidden indicator of slide " + CStr(slideindex) + " to False")
                    Presentation.Slides.Item(slideindex).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse
                    ResetSlide = True
                End If
                Ready = False
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("SetHiddenToFalse error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Hides the slide if it is not already msoTrue and reports that change through ResetSlide.
    ''' </summary>
    Private Sub SetHiddenToTrue(ByRef Presentation As PowerPoint.Presentation, ByRef slideindex As Integer, ByRef ResetSlide As Boolean)
        Dim Ready As Boolean = True
        Do While Ready
            Try
                If Presentation.Slides.Item(slideindex).SlideShowTransition.Hidden <> Microsoft.Office.Core.MsoTriState.msoTrue Then
                    pplib.Logging.LogMessageToFile("ProcessSlide set hidden indicator of slide " + CStr(slideindex) + " to True")
                    Presentation.Slides.Item(slideindex).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoTrue
                    ResetSlide = True
                End If
                Ready = False
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("SetHiddenToTrue error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Sub


    ''' <summary>
    ''' Searches forward from the current show position to the last slide, then wraps to slides 1
    ''' through the one before the current position. It returns the first slide whose field 15 is
    ''' exactly "1": with 10 slides and position 7, it checks 7 to 10, then 1 to 6. If none matches,
    ''' it returns the default 0.
    ''' </summary>
    Public Function NextHighPrioritySlide(ByVal Presentation As PowerPoint.Presentation) As Int16
        Dim i As Integer
        Dim CurrentSlide As Integer
        Dim SlideSettingsArray() As String
        Dim Ready As Boolean = True
        Do While Ready
            Try
                CurrentSlide = Presentation.SlideShowWindow.View.CurrentShowPosition
                For i = CurrentSlide To Presentation.Slides.Count
                    ' A slide without settings yields Nothing, which Split turns into a single
                    ' empty element; the UBound test then skips it, as it skips any value with
                    ' fewer than 16 fields.
                    SlideSettingsArray = Split(SlideSettings(Presentation, i), separator)
                    If (UBound(SlideSettingsArray) >= 15) Then
                        If SlideSettingsArray(15) = "1" Then
                            Return i
                        End If
                    End If
                Next

                For i = 1 To CurrentSlide - 1
                    SlideSettingsArray = Split(SlideSettings(Presentation, i), separator)
                    If (UBound(SlideSettingsArray) >= 15) Then
                        If SlideSettingsArray(15) = "1" Then
                            Return i
                        End If
                    End If
                Next
                Ready = False
            Catch ex As System.Exception
                If (ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER")) Then
                    System.Threading.Thread.Sleep(50)
                Else
                    pplib.Logging.LogMessageToFile("NextHighPrioritySlide error: " + ex.Message)
                    Throw ex
                End If
            End Try
        Loop
    End Function


End Class
