<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControlWizard_BaselineN
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtBaselineN As System.Windows.Forms.TextBox
    Friend WithEvents btnConstantSize As System.Windows.Forms.RadioButton
    Friend WithEvents btnSameAsBaseline As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCustomSize As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtBaselineN = New System.Windows.Forms.TextBox
        Me.btnConstantSize = New System.Windows.Forms.RadioButton
        Me.btnSameAsBaseline = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCustomSize = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(448, 24)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 32)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(448, 72)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 32)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        '
        'txtBaselineN
        '
        Me.txtBaselineN.Location = New System.Drawing.Point(304, 224)
        Me.txtBaselineN.Name = "txtBaselineN"
        Me.txtBaselineN.Size = New System.Drawing.Size(64, 20)
        Me.txtBaselineN.TabIndex = 9
        Me.txtBaselineN.Text = ""
        '
        'btnConstantSize
        '
        Me.btnConstantSize.Location = New System.Drawing.Point(32, 224)
        Me.btnConstantSize.Name = "btnConstantSize"
        Me.btnConstantSize.Size = New System.Drawing.Size(248, 16)
        Me.btnConstantSize.TabIndex = 8
        Me.btnConstantSize.Text = "Constant size for each population and locus"
        '
        'btnSameAsBaseline
        '
        Me.btnSameAsBaseline.Location = New System.Drawing.Point(32, 192)
        Me.btnSameAsBaseline.Name = "btnSameAsBaseline"
        Me.btnSameAsBaseline.Size = New System.Drawing.Size(240, 16)
        Me.btnSameAsBaseline.TabIndex = 7
        Me.btnSameAsBaseline.Text = "Same as real baseline"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(352, 88)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "This program simulates new baseline data to analyze simulated mixtures. The contr" & _
            "ol file must specify how many genes to sample from each simulated baseline popul" & _
            "ation. This wizard gives you three choices."
        '
        'btnCustomSize
        '
        Me.btnCustomSize.Location = New System.Drawing.Point(32, 256)
        Me.btnCustomSize.Name = "btnCustomSize"
        Me.btnCustomSize.Size = New System.Drawing.Size(248, 16)
        Me.btnCustomSize.TabIndex = 10
        Me.btnCustomSize.Text = "Custom sizes for each population and locus"
        '
        'frmControlWizard_BaselineN
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(528, 301)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCustomSize, Me.txtBaselineN, Me.btnConstantSize, Me.btnSameAsBaseline, Me.Label2, Me.cmdCancel, Me.cmdOK})
        Me.Name = "frmControlWizard_BaselineN"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Control/Mixture File Wizard: Baseline Sample Sizes"
        Me.ResumeLayout(False)

    End Sub

End Class
