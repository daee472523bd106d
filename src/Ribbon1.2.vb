''' <summary>
''' Every click handler ignores its arguments and forwards to a shared EventHandler routine, so
''' button behaviour lives there.
''' </summary>
Public Class Ribbon1

    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
    End Sub

    Private Sub ButtonTimings_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonTimings.Click
        EventHandler.ShowTimings()
    End Sub

    ''' <summary>
    ''' The designer sets this toggle's Visible to False and nothing in this class changes that, so
    ''' this handler runs only after other code shows it.
    ''' </summary>
    Private Sub ToggleButtonShowIcon_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ToggleButtonShowIcon.Click
        EventHandler.ShowHideIcon()
    End Sub

    Private Sub ButtonCheckForUpdate_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonCheckForUpdate.Click
        EventHandler.checkForUpdate()
    End Sub

    Private Sub ButtonHelp_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonHelp.Click
        EventHandler.Help()
    End Sub

    Private Sub ButtonWebsite_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonWebsite.Click
        EventHandler.Website()
    End Sub

End Class
