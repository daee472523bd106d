Module modPlanPoint
    Public PPLib As PresentationPoint.Library.Application
    Public FuncUsed As Boolean

    ''' <summary>Opens the address in the user's default browser (xdg-open asks the desktop for it).</summary>
    Public Sub GoToURL(ByVal url As String)
        Process.Start("xdg-open", url)
    End Sub
End Module
