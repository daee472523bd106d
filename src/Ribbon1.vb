' Ribbon click handlers that hold no logic of their own and pass each button click on to a method
' of the ThisAddIn instance stored in EventHandler.
Imports Microsoft.Office.Tools.Ribbon

Public Class Ribbon1
    ''' <summary>
    ''' Nothing in this class assigns this field, so it must be set before any button is clicked, or
    ''' every handler below throws a NullReferenceException.
    ''' </summary>
    Friend EventHandler As ThisAddIn

    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub ButtonTimings_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonTimings.Click
        EventHandler.ShowTimings()
    End Sub

    ''' <summary>
    ''' Passes the click on without reading the toggle's Checked state.
    ''' </summary>
    Private Sub ToggleButtonShowIcon_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ToggleButtonShowIcon.Click
        EventHandler.ShowHideIcon()
    End Sub
    Private Sub ButtonCheckForUpdate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonCheckForUpdate.Click
        EventHandler.checkForUpdate()
    End Sub

    Private Sub ButtonHelp_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonHelp.Click
        EventHandler.Help()
    End Sub

    Private Sub ButtonWebsite_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonWebsite.Click
        EventHandler.Website()
    End Sub

    Private Sub ButtonAbout_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonAbout.Click
        EventHandler.About()
    End Sub
End Class
