<global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmONCORMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip_ONCOR = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenBaselineFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseBaselineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenGroupsFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CopySelectedTextToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MixtureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EstimateMixtureProportionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OutputMixtureProportionsOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.menuMixtureAnalysis_Bootstrap = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SimulationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ControlFileSimulationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ErrorDecompositionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AssignmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AssignIndividualsToBaselinePopulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.LeaveOneOutTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AssignmentTestSimulation = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContactForHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tabsData = New System.Windows.Forms.TabControl
        Me.tabBaseline = New System.Windows.Forms.TabPage
        Me.rtbBaseline = New System.Windows.Forms.RichTextBox
        Me.tabRG = New System.Windows.Forms.TabPage
        Me.rtbReportingGroups = New System.Windows.Forms.RichTextBox
        Me.tabMixture = New System.Windows.Forms.TabPage
        Me.rtbMixture = New System.Windows.Forms.RichTextBox
        Me.tabOutput = New System.Windows.Forms.TabPage
        Me.rtbOutput = New System.Windows.Forms.RichTextBox
        Me.StatusStrip_ONCOR = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.pbarONCOR = New System.Windows.Forms.ToolStripProgressBar
        Me.MenuStrip_ONCOR.SuspendLayout()
        Me.tabsData.SuspendLayout()
        Me.tabBaseline.SuspendLayout()
        Me.tabRG.SuspendLayout()
        Me.tabMixture.SuspendLayout()
        Me.tabOutput.SuspendLayout()
        Me.StatusStrip_ONCOR.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip_ONCOR
        '
        Me.MenuStrip_ONCOR.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolStripMenuItem1, Me.MixtureToolStripMenuItem, Me.AssignmentToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip_ONCOR.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip_ONCOR.Name = "MenuStrip_ONCOR"
        Me.MenuStrip_ONCOR.Size = New System.Drawing.Size(792, 24)
        Me.MenuStrip_ONCOR.TabIndex = 0
        Me.MenuStrip_ONCOR.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenBaselineFileToolStripMenuItem, Me.CloseBaselineToolStripMenuItem, Me.OpenGroupsFileToolStripMenuItem, Me.ToolStripSeparator3, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenBaselineFileToolStripMenuItem
        '
        Me.OpenBaselineFileToolStripMenuItem.Name = "OpenBaselineFileToolStripMenuItem"
        Me.OpenBaselineFileToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.OpenBaselineFileToolStripMenuItem.Text = "Open Baseline data"
        Me.OpenBaselineFileToolStripMenuItem.ToolTipText = "Opens a 'baseline' file in GENEPOP format."
        '
        'CloseBaselineToolStripMenuItem
        '
        Me.CloseBaselineToolStripMenuItem.Name = "CloseBaselineToolStripMenuItem"
        Me.CloseBaselineToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.CloseBaselineToolStripMenuItem.Text = "Close Baseline"
        '
        'OpenGroupsFileToolStripMenuItem
        '
        Me.OpenGroupsFileToolStripMenuItem.Name = "OpenGroupsFileToolStripMenuItem"
        Me.OpenGroupsFileToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.OpenGroupsFileToolStripMenuItem.Text = "Open Reporting Groups"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(195, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopySelectedTextToClipboardToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(37, 20)
        Me.ToolStripMenuItem1.Text = "Edit"
        '
        'CopySelectedTextToClipboardToolStripMenuItem
        '
        Me.CopySelectedTextToClipboardToolStripMenuItem.Name = "CopySelectedTextToClipboardToolStripMenuItem"
        Me.CopySelectedTextToClipboardToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        Me.CopySelectedTextToClipboardToolStripMenuItem.Text = "Copy selected text to Clipboard"
        '
        'MixtureToolStripMenuItem
        '
        Me.MixtureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EstimateMixtureProportionsToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItem2, Me.SimulationsToolStripMenuItem, Me.ControlFileSimulationsToolStripMenuItem, Me.ErrorDecompositionToolStripMenuItem})
        Me.MixtureToolStripMenuItem.Name = "MixtureToolStripMenuItem"
        Me.MixtureToolStripMenuItem.Size = New System.Drawing.Size(97, 20)
        Me.MixtureToolStripMenuItem.Text = "Mixture Analysis"
        '
        'EstimateMixtureProportionsToolStripMenuItem
        '
        Me.EstimateMixtureProportionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OutputMixtureProportionsOnlyToolStripMenuItem, Me.menuMixtureAnalysis_Bootstrap})
        Me.EstimateMixtureProportionsToolStripMenuItem.Name = "EstimateMixtureProportionsToolStripMenuItem"
        Me.EstimateMixtureProportionsToolStripMenuItem.Size = New System.Drawing.Size(388, 22)
        Me.EstimateMixtureProportionsToolStripMenuItem.Text = "Estimate mixture proportions"
        Me.EstimateMixtureProportionsToolStripMenuItem.ToolTipText = "Estimate mixture proportions using a baseline file and a mixture file."
        '
        'OutputMixtureProportionsOnlyToolStripMenuItem
        '
        Me.OutputMixtureProportionsOnlyToolStripMenuItem.Name = "OutputMixtureProportionsOnlyToolStripMenuItem"
        Me.OutputMixtureProportionsOnlyToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.OutputMixtureProportionsOnlyToolStripMenuItem.Text = "Mixture proportions only"
        '
        'menuMixtureAnalysis_Bootstrap
        '
        Me.menuMixtureAnalysis_Bootstrap.Name = "menuMixtureAnalysis_Bootstrap"
        Me.menuMixtureAnalysis_Bootstrap.Size = New System.Drawing.Size(274, 22)
        Me.menuMixtureAnalysis_Bootstrap.Text = "Mixture proportions AND Bootstrap CI's"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(385, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(388, 22)
        Me.ToolStripMenuItem2.Text = "Simulate a single mixture sample. Output data to GENEPOP file."
        '
        'SimulationsToolStripMenuItem
        '
        Me.SimulationsToolStripMenuItem.Name = "SimulationsToolStripMenuItem"
        Me.SimulationsToolStripMenuItem.Size = New System.Drawing.Size(388, 22)
        Me.SimulationsToolStripMenuItem.Text = "100% simulations"
        '
        'ControlFileSimulationsToolStripMenuItem
        '
        Me.ControlFileSimulationsToolStripMenuItem.Name = "ControlFileSimulationsToolStripMenuItem"
        Me.ControlFileSimulationsToolStripMenuItem.Size = New System.Drawing.Size(388, 22)
        Me.ControlFileSimulationsToolStripMenuItem.Text = "Realistic fishery simulations"
        '
        'ErrorDecompositionToolStripMenuItem
        '
        Me.ErrorDecompositionToolStripMenuItem.Name = "ErrorDecompositionToolStripMenuItem"
        Me.ErrorDecompositionToolStripMenuItem.Size = New System.Drawing.Size(388, 22)
        Me.ErrorDecompositionToolStripMenuItem.Text = "Three way error decomposition: Fishery, Loci, Baseline"
        '
        'AssignmentToolStripMenuItem
        '
        Me.AssignmentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AssignIndividualsToBaselinePopulationToolStripMenuItem, Me.ToolStripSeparator2, Me.LeaveOneOutTestToolStripMenuItem, Me.AssignmentTestSimulation})
        Me.AssignmentToolStripMenuItem.Name = "AssignmentToolStripMenuItem"
        Me.AssignmentToolStripMenuItem.Size = New System.Drawing.Size(123, 20)
        Me.AssignmentToolStripMenuItem.Text = "Individual Assignment"
        '
        'AssignIndividualsToBaselinePopulationToolStripMenuItem
        '
        Me.AssignIndividualsToBaselinePopulationToolStripMenuItem.Name = "AssignIndividualsToBaselinePopulationToolStripMenuItem"
        Me.AssignIndividualsToBaselinePopulationToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.AssignIndividualsToBaselinePopulationToolStripMenuItem.Text = "Assign individuals to baseline populations"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(278, 6)
        '
        'LeaveOneOutTestToolStripMenuItem
        '
        Me.LeaveOneOutTestToolStripMenuItem.Name = "LeaveOneOutTestToolStripMenuItem"
        Me.LeaveOneOutTestToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.LeaveOneOutTestToolStripMenuItem.Text = "Leave-One-Out test"
        '
        'AssignmentTestSimulation
        '
        Me.AssignmentTestSimulation.Name = "AssignmentTestSimulation"
        Me.AssignmentTestSimulation.Size = New System.Drawing.Size(281, 22)
        Me.AssignmentTestSimulation.Text = "Realistic fishery simulation"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContactForHelpToolStripMenuItem})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'ContactForHelpToolStripMenuItem
        '
        Me.ContactForHelpToolStripMenuItem.Name = "ContactForHelpToolStripMenuItem"
        Me.ContactForHelpToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ContactForHelpToolStripMenuItem.Text = "Contact for assistance"
        '
        'tabsData
        '
        Me.tabsData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabsData.Controls.Add(Me.tabBaseline)
        Me.tabsData.Controls.Add(Me.tabRG)
        Me.tabsData.Controls.Add(Me.tabMixture)
        Me.tabsData.Controls.Add(Me.tabOutput)
        Me.tabsData.ItemSize = New System.Drawing.Size(67, 18)
        Me.tabsData.Location = New System.Drawing.Point(20, 40)
        Me.tabsData.Name = "tabsData"
        Me.tabsData.SelectedIndex = 0
        Me.tabsData.Size = New System.Drawing.Size(750, 500)
        Me.tabsData.TabIndex = 17
        Me.tabsData.TabStop = False
        '
        'tabBaseline
        '
        Me.tabBaseline.Controls.Add(Me.rtbBaseline)
        Me.tabBaseline.Location = New System.Drawing.Point(4, 22)
        Me.tabBaseline.Name = "tabBaseline"
        Me.tabBaseline.Size = New System.Drawing.Size(742, 474)
        Me.tabBaseline.TabIndex = 16
        Me.tabBaseline.Text = "Baseline Data"
        Me.tabBaseline.UseVisualStyleBackColor = True
        '
        'rtbBaseline
        '
        Me.rtbBaseline.AcceptsTab = True
        Me.rtbBaseline.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbBaseline.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbBaseline.Location = New System.Drawing.Point(0, 0)
        Me.rtbBaseline.Name = "rtbBaseline"
        Me.rtbBaseline.Size = New System.Drawing.Size(742, 474)
        Me.rtbBaseline.TabIndex = 0
        Me.rtbBaseline.TabStop = False
        Me.rtbBaseline.Text = ""
        Me.rtbBaseline.WordWrap = False
        '
        'tabRG
        '
        Me.tabRG.Controls.Add(Me.rtbReportingGroups)
        Me.tabRG.Location = New System.Drawing.Point(4, 22)
        Me.tabRG.Name = "tabRG"
        Me.tabRG.Size = New System.Drawing.Size(742, 474)
        Me.tabRG.TabIndex = 19
        Me.tabRG.Text = "Reporting Groups"
        Me.tabRG.UseVisualStyleBackColor = True
        '
        'rtbReportingGroups
        '
        Me.rtbReportingGroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbReportingGroups.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbReportingGroups.Location = New System.Drawing.Point(0, 0)
        Me.rtbReportingGroups.Name = "rtbReportingGroups"
        Me.rtbReportingGroups.Size = New System.Drawing.Size(742, 474)
        Me.rtbReportingGroups.TabIndex = 6
        Me.rtbReportingGroups.Text = ""
        Me.rtbReportingGroups.WordWrap = False
        '
        'tabMixture
        '
        Me.tabMixture.Controls.Add(Me.rtbMixture)
        Me.tabMixture.Location = New System.Drawing.Point(4, 22)
        Me.tabMixture.Name = "tabMixture"
        Me.tabMixture.Size = New System.Drawing.Size(742, 474)
        Me.tabMixture.TabIndex = 24
        Me.tabMixture.Text = "Mixture"
        Me.tabMixture.UseVisualStyleBackColor = True
        '
        'rtbMixture
        '
        Me.rtbMixture.AcceptsTab = True
        Me.rtbMixture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbMixture.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbMixture.Location = New System.Drawing.Point(0, 0)
        Me.rtbMixture.Name = "rtbMixture"
        Me.rtbMixture.Size = New System.Drawing.Size(742, 474)
        Me.rtbMixture.TabIndex = 1
        Me.rtbMixture.TabStop = False
        Me.rtbMixture.Text = ""
        Me.rtbMixture.WordWrap = False
        '
        'tabOutput
        '
        Me.tabOutput.Controls.Add(Me.rtbOutput)
        Me.tabOutput.Location = New System.Drawing.Point(4, 22)
        Me.tabOutput.Name = "tabOutput"
        Me.tabOutput.Size = New System.Drawing.Size(742, 474)
        Me.tabOutput.TabIndex = 23
        Me.tabOutput.Text = "Output"
        Me.tabOutput.UseVisualStyleBackColor = True
        '
        'rtbOutput
        '
        Me.rtbOutput.AcceptsTab = True
        Me.rtbOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbOutput.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbOutput.Location = New System.Drawing.Point(0, 0)
        Me.rtbOutput.Name = "rtbOutput"
        Me.rtbOutput.Size = New System.Drawing.Size(742, 474)
        Me.rtbOutput.TabIndex = 0
        Me.rtbOutput.TabStop = False
        Me.rtbOutput.Text = ""
        Me.rtbOutput.WordWrap = False
        '
        'StatusStrip_ONCOR
        '
        Me.StatusStrip_ONCOR.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.pbarONCOR})
        Me.StatusStrip_ONCOR.Location = New System.Drawing.Point(0, 551)
        Me.StatusStrip_ONCOR.Name = "StatusStrip_ONCOR"
        Me.StatusStrip_ONCOR.Size = New System.Drawing.Size(792, 22)
        Me.StatusStrip_ONCOR.TabIndex = 18
        Me.StatusStrip_ONCOR.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(38, 17)
        Me.lblStatus.Text = "Ready"
        '
        'pbarONCOR
        '
        Me.pbarONCOR.Name = "pbarONCOR"
        Me.pbarONCOR.Size = New System.Drawing.Size(100, 16)
        Me.pbarONCOR.Step = 1
        Me.pbarONCOR.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pbarONCOR.Visible = False
        '
        'frmONCORMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.Add(Me.StatusStrip_ONCOR)
        Me.Controls.Add(Me.tabsData)
        Me.Controls.Add(Me.MenuStrip_ONCOR)
        Me.MainMenuStrip = Me.MenuStrip_ONCOR
        Me.MinimumSize = New System.Drawing.Size(600, 600)
        Me.Name = "frmONCORMain"
        Me.Text = "ONCOR"
        Me.MenuStrip_ONCOR.ResumeLayout(False)
        Me.MenuStrip_ONCOR.PerformLayout()
        Me.tabsData.ResumeLayout(False)
        Me.tabBaseline.ResumeLayout(False)
        Me.tabRG.ResumeLayout(False)
        Me.tabMixture.ResumeLayout(False)
        Me.tabOutput.ResumeLayout(False)
        Me.StatusStrip_ONCOR.ResumeLayout(False)
        Me.StatusStrip_ONCOR.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip_ONCOR As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MixtureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssignmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenBaselineFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabsData As System.Windows.Forms.TabControl
    Friend WithEvents tabBaseline As System.Windows.Forms.TabPage
    Friend WithEvents tabRG As System.Windows.Forms.TabPage
    Public WithEvents rtbReportingGroups As System.Windows.Forms.RichTextBox
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Public WithEvents rtbOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents StatusStrip_ONCOR As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pbarONCOR As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tabMixture As System.Windows.Forms.TabPage
    Friend WithEvents EstimateMixtureProportionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SimulationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ControlFileSimulationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenGroupsFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseBaselineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopySelectedTextToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutputMixtureProportionsOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuMixtureAnalysis_Bootstrap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AssignIndividualsToBaselinePopulationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeaveOneOutTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorDecompositionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactForHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AssignmentTestSimulation As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents rtbMixture As System.Windows.Forms.RichTextBox
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rtbBaseline As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem

End Class
