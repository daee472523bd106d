' Small working replacement for the vendor library that ThisAddIn creates as PPLib: logging to a file,
' the company's web pages in the default browser, and the About box. It grants and checks no licence.
Imports System.Windows.Forms

Namespace PresentationPoint.Library

    Public Class Application
        Public Property Company As String
        Public Property ProgramName As String
        Public Property Version As String
        Public Property OEMProductName As String
        Public Property OEMProductLongName As String
        Public Property OEMAboutImage As System.Drawing.Image
        Public ReadOnly Property Logging As Logging
        Public ReadOnly Property Website As New Website
        Public ReadOnly Property Licensing As New Licensing

        Public Sub New()
            Logging = New Logging(Me)
        End Sub
    End Class

    ''' <summary>
    ''' One log file a day, in the user's application-data folder under Company\ProgramName; when
    ''' logging starts, log files older than LogDeleteThreshold days are deleted.
    ''' </summary>
    Public Class Logging
        Private ReadOnly Owner As Application
        Private Started As Boolean
        Public Property LogDeleteThreshold As Integer

        Friend Sub New(ByVal owner As Application)
            Me.Owner = owner
        End Sub

        Public Sub LogMessageToFile(ByVal text As String)
            Dim folder = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Owner.Company, Owner.ProgramName)
            SyncLock Me
                IO.Directory.CreateDirectory(folder)
                If Not Started Then
                    Started = True
                    For Each old In IO.Directory.GetFiles(folder, "*.log")
                        If IO.File.GetLastWriteTime(old) < Now.AddDays(-LogDeleteThreshold) Then IO.File.Delete(old)
                    Next
                End If
                IO.File.AppendAllText(IO.Path.Combine(folder, Now.ToString("yyyyMMdd") & ".log"), Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & text & Environment.NewLine)
            End SyncLock
        End Sub
    End Class

    ''' <summary>Each page's address is composed from CompanyURL and opened in the desktop's default browser (xdg-open).</summary>
    Public Class Website
        Public Property CompanyURL As String = "http://www.examplesoft.example/"

        Public Sub OpenCompanyWebsite(ByVal page As String)
            Open(CompanyURL & page)
        End Sub

        Public Sub OpenSupportPage(ByVal productCode As String, ByVal language As String, ByVal version As String)
            Open(CompanyURL & "support/?product=" & productCode & "&lang=" & language & "&version=" & version)
        End Sub

        Public Sub CheckForUpdatesURL(ByVal productCode As String, ByVal language As String, ByVal version As String)
            Open(CompanyURL & "update/?product=" & productCode & "&lang=" & language & "&version=" & version)
        End Sub

        Private Shared Sub Open(ByVal address As String)
            Process.Start("xdg-open", address)
        End Sub
    End Class

    Public Class Licensing
        Public Property password As String
        Public Property ProductCode As String
        Public Property ProductName As String
        Public Property ProductVersion As String
        Public Property Language As String

        ''' <summary>A modal About box over the host's window with the product's name, version and copyright.</summary>
        Public Sub ShowAbout(ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal language As String, ByVal oemName As String, ByVal oemLongName As String, ByVal oemImage As System.Drawing.Image, ByVal showName As Boolean, ByVal showVersion As Boolean, ByVal showCopyright As Boolean, ByVal showLogo As Boolean, ByVal copyright As String)
            Using box As New Form With {.Text = "About", .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual, .ClientSize = New System.Drawing.Size(320, 150)}
                box.Location = New System.Drawing.Point(CInt(left + (width - box.Width) / 2), CInt(top + (height - box.Height) / 2))
                Dim name = If(String.IsNullOrEmpty(oemName), ProductName, oemName)
                box.Controls.Add(New Label With {.Name = "lblAbout", .Text = name & vbCrLf & "Version " & ProductVersion & vbCrLf & copyright, .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(296, 90)})
                If oemImage IsNot Nothing Then box.Controls.Add(New PictureBox With {.Image = oemImage, .Location = New System.Drawing.Point(12, 104), .SizeMode = PictureBoxSizeMode.Zoom, .Size = New System.Drawing.Size(48, 36)})
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New System.Drawing.Point(233, 115)}
                box.Controls.Add(ok)
                box.AcceptButton = ok
                box.ShowDialog()
            End Using
        End Sub
    End Class

End Namespace
