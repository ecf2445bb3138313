<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControlWizard_WhichBaseline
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstPopsToUse As System.Windows.Forms.ListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lstPopsBaseline As System.Windows.Forms.ListBox
    Friend WithEvents cmdAllBaselinePops As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControlWizard_WhichBaseline))
        Me.lstPopsBaseline = New System.Windows.Forms.ListBox
        Me.lstPopsToUse = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdAllBaselinePops = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lstPopsBaseline
        '
        Me.lstPopsBaseline.Location = New System.Drawing.Point(32, 216)
        Me.lstPopsBaseline.Name = "lstPopsBaseline"
        Me.lstPopsBaseline.Size = New System.Drawing.Size(152, 238)
        Me.lstPopsBaseline.TabIndex = 0
        '
        'lstPopsToUse
        '
        Me.lstPopsToUse.Location = New System.Drawing.Point(296, 216)
        Me.lstPopsToUse.Name = "lstPopsToUse"
        Me.lstPopsToUse.Size = New System.Drawing.Size(152, 238)
        Me.lstPopsToUse.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Populations in Baseline"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(296, 192)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Populations to include"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(384, 16)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 32)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(384, 64)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 32)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdAllBaselinePops
        '
        Me.cmdAllBaselinePops.Location = New System.Drawing.Point(208, 376)
        Me.cmdAllBaselinePops.Name = "cmdAllBaselinePops"
        Me.cmdAllBaselinePops.Size = New System.Drawing.Size(64, 32)
        Me.cmdAllBaselinePops.TabIndex = 6
        Me.cmdAllBaselinePops.Text = "All -->"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(208, 256)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(64, 32)
        Me.cmdAdd.TabIndex = 7
        Me.cmdAdd.Text = "-->"
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(208, 304)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(64, 32)
        Me.cmdRemove.TabIndex = 8
        Me.cmdRemove.Text = "<--"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(288, 104)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(296, 40)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Which populations do you want to include?"
        '
        'frmControlWizard_WhichBaseline
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 477)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdAllBaselinePops)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstPopsToUse)
        Me.Controls.Add(Me.lstPopsBaseline)
        Me.Name = "frmControlWizard_WhichBaseline"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Control/Mixture File Wizard:  Which  populations to use?"
        Me.ResumeLayout(False)

    End Sub

End Class
