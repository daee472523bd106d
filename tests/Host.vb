' Helpers for the tests: the add-in started as the example starts it, schedules as the Timing dialog
' writes them, a user answering the modal windows, the browser the add-in asks, and the log file.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools.Ribbon

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Host

    Friend Function Start(Optional ByVal version As String = "16.0") As GARVETIX.ThisAddIn
        Return Example.Program.StartHost(version)
    End Function

    Friend ReadOnly Property App As Microsoft.Office.Interop.PowerPoint.Application
        Get
            Return Example.Program.App
        End Get
    End Property

    Friend Function Control(Of T As RibbonControl)(ByVal name As String) As T
        Return CType(Example.Program.Controls().First(Function(c) c.Name = name), T)
    End Function

    Friend Sub Click(ByVal name As String)
        Control(Of RibbonButton)(name).PerformClick()
    End Sub

    ''' <summary>A schedule in the Timing dialog's format, days from today; weekdays Monday first as 0/1.</summary>
    Friend Function Schedule(ByVal firstDay As Integer, ByVal lastDay As Integer, Optional ByVal fromTime As String = Nothing, Optional ByVal toTime As String = "17:00", Optional ByVal onlyOn As String = Nothing, Optional ByVal high As Boolean = False, Optional ByVal exactly As Boolean = False) As String
        Dim days = If(onlyOn, "1111111").Select(Function(c) c.ToString())
        Dim fields As New List(Of String) From {Today.AddDays(firstDay).ToString("MMddyyyy"), Today.AddDays(lastDay).ToString("MMddyyyy"), CStr(fromTime Is Nothing), CStr(fromTime IsNot Nothing), If(fromTime, "08:00"), toTime, CStr(onlyOn Is Nothing), CStr(onlyOn IsNot Nothing)}
        fields.AddRange(days)
        fields.Add(If(high, "1", "0"))
        fields.Add(If(exactly, "1", "0"))
        Return String.Join(vbLf, fields)
    End Function

    Friend ReadOnly Visible As String = Schedule(-1, 1)
    Friend ReadOnly Past As String = Schedule(-10, -1)

    Friend Function Hidden(ByVal pres As Presentation) As String
        Return String.Concat(pres.Slides.Select(Function(s) If(s.SlideShowTransition.Hidden = MsoTriState.msoTrue, "H", "v")))
    End Function

    Friend Function Wait(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 5) As Boolean
        Dim limit = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > limit
            Threading.Thread.Sleep(50)
        Loop
        Return done()
    End Function

    ''' <summary>Every text that a window shows, the message box's own text among them.</summary>
    Friend Function Texts(ByVal f As Form) As String
        Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim all = f.Text & vbLf & If(message Is Nothing, "", message.GetValue(f)) & vbLf
        For Each c As Control In f.Controls
            all &= c.Text & vbLf
        Next
        Return all
    End Function

    ''' <summary>A step that reads the window on top into seen and closes it.</summary>
    Friend Function Dismiss(ByVal seen As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   seen.Add(Texts(f))
                   f.Close()
               End Sub
    End Function

    ''' <summary>The browser that the desktop opens: a stand-in xdg-open first on the PATH, recording each address.</summary>
    Friend Class Browser
        Private ReadOnly Record As String

        Friend Sub New()
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "browser-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(folder)
            Record = IO.Path.Combine(folder, "opened")
            Dim script = IO.Path.Combine(folder, "xdg-open")
            IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & Record & "'" & vbLf)
            Process.Start("chmod", "+x " & script).WaitForExit()
            Environment.SetEnvironmentVariable("PATH", folder & ":" & Environment.GetEnvironmentVariable("PATH"))
        End Sub

        Friend Function Opened(Optional ByVal expected As Integer = 1) As String()
            Wait(Function() IO.File.Exists(Record) AndAlso IO.File.ReadAllLines(Record).Length >= expected, 3)
            Threading.Thread.Sleep(300)
            Return If(IO.File.Exists(Record), IO.File.ReadAllLines(Record), New String() {})
        End Function
    End Class

    ''' <summary>What the add-in writes to its log from now on.</summary>
    Friend Class Log
        Private ReadOnly File As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ExampleSoft", "PlanPoint", Now.ToString("yyyyMMdd") & ".log")
        Private ReadOnly From As Long = If(IO.File.Exists(File), New IO.FileInfo(File).Length, 0)

        Friend Function Written() As String
            Using s As New IO.FileStream(File, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                s.Seek(From, IO.SeekOrigin.Begin)
                Return New IO.StreamReader(s).ReadToEnd()
            End Using
        End Function
    End Class
End Module

''' <summary>A user answering the modal windows in turn: each step is handed the window on top.</summary>
Friend Class User
    Implements IDisposable
    Private ReadOnly Steps As Queue(Of Action(Of Form))
    Private WithEvents Ticker As New Timer With {.Interval = 100}
    Private Pending As Boolean

    Friend Sub New(ByVal ParamArray steps() As Action(Of Form))
        Me.Steps = New Queue(Of Action(Of Form))(steps)
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        Dim top = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If Pending OrElse top Is Nothing OrElse Steps.Count = 0 Then Return
        ' The step runs outside this tick, so that the ticks go on in a window that it opens.
        Dim answer = Steps.Dequeue()
        Pending = True
        top.BeginInvoke(Sub()
                            Pending = False
                            answer(top)
                        End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class
