Module modPlanPoint
    Public PPLib As PresentationPoint.Library.Application
    Public FuncUsed As Boolean

    ''' <summary>Opens the address in the user's default browser.</summary>
    Public Sub GoToURL(ByVal url As String)
        Process.Start(url)
    End Sub
End Module
