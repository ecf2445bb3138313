<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControlAssignment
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
        Me.ControlOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNSimulations = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtNMixture = New System.Windows.Forms.TextBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblSelectPops = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblSampleSizeFile = New System.Windows.Forms.Label
        Me.lblSampleSizeFolder = New System.Windows.Forms.Label
        Me.lblFolderSampleSizes = New System.Windows.Forms.Label
        Me.lblFileSampleSizes = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdOpenSampleSizeFile = New System.Windows.Forms.Button
        Me.radOpenSampleSizeFile = New System.Windows.Forms.RadioButton
        Me.radSameSampleSizes = New System.Windows.Forms.RadioButton
        Me.txtOutputFile = New System.Windows.Forms.TextBox
        Me.cmdOutput = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.ControlSaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.lblOutputFile = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.panelOutputFile = New System.Windows.Forms.Panel
        Me.lblOutputFolder = New System.Windows.Forms.Label
        Me.lblFolder = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.txtMixtureProportions = New System.Windows.Forms.TextBox
        Me.cmdSelectMixtureProportionsFile = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblMixtureProportionsFolder = New System.Windows.Forms.Label
        Me.ControlOpenFileDialog_Fishery = New System.Windows.Forms.OpenFileDialog
        Me.lblMixtureProportionsFile = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.panelOutputFile.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(146, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "2. Number of simulations"
        '
        'txtNSimulations
        '
        Me.txtNSimulations.Location = New System.Drawing.Point(333, 20)
        Me.txtNSimulations.Name = "txtNSimulations"
        Me.txtNSimulations.Size = New System.Drawing.Size(55, 20)
        Me.txtNSimulations.TabIndex = 7
        Me.txtNSimulations.Text = "100"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(231, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "3. Number of fish to sample from fishery"
        '
        'txtNMixture
        '
        Me.txtNMixture.Location = New System.Drawing.Point(333, 62)
        Me.txtNMixture.Name = "txtNMixture"
        Me.txtNMixture.Size = New System.Drawing.Size(55, 20)
        Me.txtNMixture.TabIndex = 9
        Me.txtNMixture.Text = "200"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(644, 80)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 32)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(644, 31)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 32)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        '
        'lblSelectPops
        '
        Me.lblSelectPops.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectPops.Location = New System.Drawing.Point(21, 156)
        Me.lblSelectPops.Name = "lblSelectPops"
        Me.lblSelectPops.Size = New System.Drawing.Size(244, 39)
        Me.lblSelectPops.TabIndex = 18
        Me.lblSelectPops.Text = "1. Please select a file that contains the parametric stock proportions in the fis" & _
            "hery. "
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblSampleSizeFile)
        Me.Panel1.Controls.Add(Me.lblSampleSizeFolder)
        Me.Panel1.Controls.Add(Me.lblFolderSampleSizes)
        Me.Panel1.Controls.Add(Me.lblFileSampleSizes)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cmdOpenSampleSizeFile)
        Me.Panel1.Controls.Add(Me.radOpenSampleSizeFile)
        Me.Panel1.Controls.Add(Me.radSameSampleSizes)
        Me.Panel1.Location = New System.Drawing.Point(320, 280)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(400, 170)
        Me.Panel1.TabIndex = 19
        '
        'lblSampleSizeFile
        '
        Me.lblSampleSizeFile.AutoSize = True
        Me.lblSampleSizeFile.Location = New System.Drawing.Point(84, 134)
        Me.lblSampleSizeFile.Name = "lblSampleSizeFile"
        Me.lblSampleSizeFile.Size = New System.Drawing.Size(100, 13)
        Me.lblSampleSizeFile.TabIndex = 33
        Me.lblSampleSizeFile.Text = "<lblSampleSizeFile>"
        '
        'lblSampleSizeFolder
        '
        Me.lblSampleSizeFolder.AutoSize = True
        Me.lblSampleSizeFolder.Location = New System.Drawing.Point(84, 102)
        Me.lblSampleSizeFolder.Name = "lblSampleSizeFolder"
        Me.lblSampleSizeFolder.Size = New System.Drawing.Size(113, 13)
        Me.lblSampleSizeFolder.TabIndex = 32
        Me.lblSampleSizeFolder.Text = "<lblSampleSizeFolder>"
        '
        'lblFolderSampleSizes
        '
        Me.lblFolderSampleSizes.AutoSize = True
        Me.lblFolderSampleSizes.Enabled = False
        Me.lblFolderSampleSizes.Location = New System.Drawing.Point(15, 102)
        Me.lblFolderSampleSizes.Name = "lblFolderSampleSizes"
        Me.lblFolderSampleSizes.Size = New System.Drawing.Size(36, 13)
        Me.lblFolderSampleSizes.TabIndex = 31
        Me.lblFolderSampleSizes.Text = "Folder"
        '
        'lblFileSampleSizes
        '
        Me.lblFileSampleSizes.AutoSize = True
        Me.lblFileSampleSizes.Location = New System.Drawing.Point(15, 134)
        Me.lblFileSampleSizes.Name = "lblFileSampleSizes"
        Me.lblFileSampleSizes.Size = New System.Drawing.Size(23, 13)
        Me.lblFileSampleSizes.TabIndex = 30
        Me.lblFileSampleSizes.Text = "File"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(149, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "4. Baseline Sample Sizes"
        '
        'cmdOpenSampleSizeFile
        '
        Me.cmdOpenSampleSizeFile.Enabled = False
        Me.cmdOpenSampleSizeFile.Location = New System.Drawing.Point(333, 128)
        Me.cmdOpenSampleSizeFile.Name = "cmdOpenSampleSizeFile"
        Me.cmdOpenSampleSizeFile.Size = New System.Drawing.Size(55, 25)
        Me.cmdOpenSampleSizeFile.TabIndex = 17
        Me.cmdOpenSampleSizeFile.Text = "Select"
        '
        'radOpenSampleSizeFile
        '
        Me.radOpenSampleSizeFile.AutoSize = True
        Me.radOpenSampleSizeFile.Location = New System.Drawing.Point(15, 70)
        Me.radOpenSampleSizeFile.Name = "radOpenSampleSizeFile"
        Me.radOpenSampleSizeFile.Size = New System.Drawing.Size(244, 17)
        Me.radOpenSampleSizeFile.TabIndex = 7
        Me.radOpenSampleSizeFile.Text = "OPEN a file containing the sample sizes to use"
        Me.radOpenSampleSizeFile.UseVisualStyleBackColor = True
        '
        'radSameSampleSizes
        '
        Me.radSameSampleSizes.AutoSize = True
        Me.radSameSampleSizes.Checked = True
        Me.radSameSampleSizes.Location = New System.Drawing.Point(15, 36)
        Me.radSameSampleSizes.Name = "radSameSampleSizes"
        Me.radSameSampleSizes.Size = New System.Drawing.Size(206, 17)
        Me.radSameSampleSizes.TabIndex = 6
        Me.radSameSampleSizes.TabStop = True
        Me.radSameSampleSizes.Text = "Use SAME sample sizes as in baseline"
        Me.radSameSampleSizes.UseVisualStyleBackColor = True
        '
        'txtOutputFile
        '
        Me.txtOutputFile.Location = New System.Drawing.Point(87, 57)
        Me.txtOutputFile.Name = "txtOutputFile"
        Me.txtOutputFile.Size = New System.Drawing.Size(172, 20)
        Me.txtOutputFile.TabIndex = 24
        '
        'cmdOutput
        '
        Me.cmdOutput.Location = New System.Drawing.Point(333, 58)
        Me.cmdOutput.Name = "cmdOutput"
        Me.cmdOutput.Size = New System.Drawing.Size(55, 25)
        Me.cmdOutput.TabIndex = 25
        Me.cmdOutput.Text = "Select"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(28, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(456, 32)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Please fill in the form below to specify the simulation parameters." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblOutputFile
        '
        Me.lblOutputFile.AutoSize = True
        Me.lblOutputFile.Location = New System.Drawing.Point(15, 64)
        Me.lblOutputFile.Name = "lblOutputFile"
        Me.lblOutputFile.Size = New System.Drawing.Size(23, 13)
        Me.lblOutputFile.TabIndex = 29
        Me.lblOutputFile.Text = "File"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "5. Output File"
        '
        'panelOutputFile
        '
        Me.panelOutputFile.Controls.Add(Me.txtOutputFile)
        Me.panelOutputFile.Controls.Add(Me.lblOutputFolder)
        Me.panelOutputFile.Controls.Add(Me.Label5)
        Me.panelOutputFile.Controls.Add(Me.lblOutputFile)
        Me.panelOutputFile.Controls.Add(Me.lblFolder)
        Me.panelOutputFile.Controls.Add(Me.cmdOutput)
        Me.panelOutputFile.Location = New System.Drawing.Point(320, 479)
        Me.panelOutputFile.Name = "panelOutputFile"
        Me.panelOutputFile.Size = New System.Drawing.Size(400, 100)
        Me.panelOutputFile.TabIndex = 31
        '
        'lblOutputFolder
        '
        Me.lblOutputFolder.AutoSize = True
        Me.lblOutputFolder.Location = New System.Drawing.Point(84, 36)
        Me.lblOutputFolder.Name = "lblOutputFolder"
        Me.lblOutputFolder.Size = New System.Drawing.Size(90, 13)
        Me.lblOutputFolder.TabIndex = 30
        Me.lblOutputFolder.Text = "<lblOutputFolder>"
        '
        'lblFolder
        '
        Me.lblFolder.AutoSize = True
        Me.lblFolder.Location = New System.Drawing.Point(15, 36)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(36, 13)
        Me.lblFolder.TabIndex = 28
        Me.lblFolder.Text = "Folder"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txtNMixture)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.txtNSimulations)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Location = New System.Drawing.Point(320, 160)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(400, 100)
        Me.Panel4.TabIndex = 32
        '
        'txtMixtureProportions
        '
        Me.txtMixtureProportions.Location = New System.Drawing.Point(35, 307)
        Me.txtMixtureProportions.Multiline = True
        Me.txtMixtureProportions.Name = "txtMixtureProportions"
        Me.txtMixtureProportions.Size = New System.Drawing.Size(223, 282)
        Me.txtMixtureProportions.TabIndex = 33
        '
        'cmdSelectMixtureProportionsFile
        '
        Me.cmdSelectMixtureProportionsFile.Location = New System.Drawing.Point(203, 198)
        Me.cmdSelectMixtureProportionsFile.Name = "cmdSelectMixtureProportionsFile"
        Me.cmdSelectMixtureProportionsFile.Size = New System.Drawing.Size(55, 25)
        Me.cmdSelectMixtureProportionsFile.TabIndex = 34
        Me.cmdSelectMixtureProportionsFile.Text = "Select"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(32, 247)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(36, 13)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Folder"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(32, 275)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 13)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "File"
        '
        'lblMixtureProportionsFolder
        '
        Me.lblMixtureProportionsFolder.AutoSize = True
        Me.lblMixtureProportionsFolder.Location = New System.Drawing.Point(103, 247)
        Me.lblMixtureProportionsFolder.Name = "lblMixtureProportionsFolder"
        Me.lblMixtureProportionsFolder.Size = New System.Drawing.Size(86, 13)
        Me.lblMixtureProportionsFolder.TabIndex = 37
        Me.lblMixtureProportionsFolder.Text = "<none selected>"
        '
        'lblMixtureProportionsFile
        '
        Me.lblMixtureProportionsFile.AutoSize = True
        Me.lblMixtureProportionsFile.Location = New System.Drawing.Point(103, 275)
        Me.lblMixtureProportionsFile.Name = "lblMixtureProportionsFile"
        Me.lblMixtureProportionsFile.Size = New System.Drawing.Size(86, 13)
        Me.lblMixtureProportionsFile.TabIndex = 38
        Me.lblMixtureProportionsFile.Text = "<none selected>"
        '
        'frmControlRealisticFisherySimulations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(759, 621)
        Me.Controls.Add(Me.lblMixtureProportionsFile)
        Me.Controls.Add(Me.lblMixtureProportionsFolder)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdSelectMixtureProportionsFile)
        Me.Controls.Add(Me.txtMixtureProportions)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.panelOutputFile)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblSelectPops)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(100, 100)
        Me.Name = "frmControlRealisticFisherySimulations"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Realistic Fishery Simulations"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.panelOutputFile.ResumeLayout(False)
        Me.panelOutputFile.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ControlOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNSimulations As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNMixture As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblSelectPops As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents radOpenSampleSizeFile As System.Windows.Forms.RadioButton
    Friend WithEvents radSameSampleSizes As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOpenSampleSizeFile As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents cmdOutput As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ControlSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lblOutputFile As System.Windows.Forms.Label
    Friend WithEvents lblFolderSampleSizes As System.Windows.Forms.Label
    Friend WithEvents lblFileSampleSizes As System.Windows.Forms.Label
    Friend WithEvents lblSampleSizeFolder As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents panelOutputFile As System.Windows.Forms.Panel
    Friend WithEvents lblOutputFolder As System.Windows.Forms.Label
    Friend WithEvents lblFolder As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblSampleSizeFile As System.Windows.Forms.Label
    Friend WithEvents txtMixtureProportions As System.Windows.Forms.TextBox
    Friend WithEvents cmdSelectMixtureProportionsFile As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblMixtureProportionsFolder As System.Windows.Forms.Label
    Friend WithEvents ControlOpenFileDialog_Fishery As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblMixtureProportionsFile As System.Windows.Forms.Label
End Class
