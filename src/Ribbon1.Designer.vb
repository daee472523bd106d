Partial Class Ribbon1
Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'Das Component-Designer wird für die Ribbonänderung benötigt.
    'Mit dem Windows Form-Designer bearbeitet werden.
    'Die Codezeilen mit dem Code-Editor ändern.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon1))
        Me.TabPlanPoint = Me.Factory.CreateRibbonTab
        Me.GroupSettings = Me.Factory.CreateRibbonGroup
        Me.ButtonTimings = Me.Factory.CreateRibbonButton
        Me.ToggleButtonShowIcon = Me.Factory.CreateRibbonToggleButton
        Me.GroupValneRio = Me.Factory.CreateRibbonGroup
        Me.ButtonWebsite = Me.Factory.CreateRibbonButton
        Me.ButtonHelp = Me.Factory.CreateRibbonButton
        Me.ButtonCheckForUpdate = Me.Factory.CreateRibbonButton
        Me.ButtonAbout = Me.Factory.CreateRibbonButton
        Me.TabPlanPoint.SuspendLayout()
        Me.GroupSettings.SuspendLayout()
        Me.GroupValneRio.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPlanPoint
        '
        Me.TabPlanPoint.Groups.Add(Me.GroupSettings)
        Me.TabPlanPoint.Groups.Add(Me.GroupValneRio)
        Me.TabPlanPoint.Label = "PlanPoint"
        Me.TabPlanPoint.Name = "TabPlanPoint"
        '
        'GroupSettings
        '
        Me.GroupSettings.Items.Add(Me.ButtonTimings)
        Me.GroupSettings.Items.Add(Me.ToggleButtonShowIcon)
        Me.GroupSettings.Label = "Settings"
        Me.GroupSettings.Name = "GroupSettings"
        '
        'ButtonTimings
        '
        Me.ButtonTimings.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonTimings.Image = Global.GARVETIX.My.Resources.Resources.Calendar
        Me.ButtonTimings.Label = "Timing"
        Me.ButtonTimings.Name = "ButtonTimings"
        Me.ButtonTimings.ShowImage = True
        '
        'ToggleButtonShowIcon
        '
        Me.ToggleButtonShowIcon.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ToggleButtonShowIcon.Image = Global.GARVETIX.My.Resources.Resources.Find
        Me.ToggleButtonShowIcon.Label = "Show icon"
        Me.ToggleButtonShowIcon.Name = "ToggleButtonShowIcon"
        Me.ToggleButtonShowIcon.ShowImage = True
        Me.ToggleButtonShowIcon.Visible = False
        '
        'GroupValneRio
        '
        Me.GroupValneRio.Items.Add(Me.ButtonWebsite)
        Me.GroupValneRio.Items.Add(Me.ButtonHelp)
        Me.GroupValneRio.Items.Add(Me.ButtonCheckForUpdate)
        Me.GroupValneRio.Items.Add(Me.ButtonAbout)
        Me.GroupValneRio.Label = "ValneRio"
        Me.GroupValneRio.Name = "GroupValneRio"
        '
        'ButtonWebsite
        '
        Me.ButtonWebsite.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonWebsite.Image = Global.GARVETIX.My.Resources.Resources.Globe
        Me.ButtonWebsite.Label = "Website"
        Me.ButtonWebsite.Name = "ButtonWebsite"
        Me.ButtonWebsite.ShowImage = True
        '
        'ButtonHelp
        '
        Me.ButtonHelp.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonHelp.Image = Global.GARVETIX.My.Resources.Resources.Help
        Me.ButtonHelp.Label = "Help"
        Me.ButtonHelp.Name = "ButtonHelp"
        Me.ButtonHelp.ShowImage = True
        '
        'ButtonCheckForUpdate
        '
        Me.ButtonCheckForUpdate.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonCheckForUpdate.Image = Global.GARVETIX.My.Resources.Resources.Download
        Me.ButtonCheckForUpdate.Label = "Check for update"
        Me.ButtonCheckForUpdate.Name = "ButtonCheckForUpdate"
        Me.ButtonCheckForUpdate.ShowImage = True
        '
        'ButtonAbout
        '
        Me.ButtonAbout.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonAbout.Image = CType(resources.GetObject("ButtonAbout.Image"), System.Drawing.Image)
        Me.ButtonAbout.Label = "About"
        Me.ButtonAbout.Name = "ButtonAbout"
        Me.ButtonAbout.ShowImage = True
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.PowerPoint.Presentation"
        Me.Tabs.Add(Me.TabPlanPoint)
        Me.TabPlanPoint.ResumeLayout(False)
        Me.TabPlanPoint.PerformLayout()
        Me.GroupSettings.ResumeLayout(False)
        Me.GroupSettings.PerformLayout()
        Me.GroupValneRio.ResumeLayout(False)
        Me.GroupValneRio.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabPlanPoint As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GroupSettings As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonTimings As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents GroupValneRio As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ButtonWebsite As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonHelp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonCheckForUpdate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ToggleButtonShowIcon As Microsoft.Office.Tools.Ribbon.RibbonToggleButton
    Friend WithEvents ButtonAbout As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "16.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property Ribbon1() As Ribbon1
        Get
            Return Me.GetRibbon(Of Ribbon1)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
