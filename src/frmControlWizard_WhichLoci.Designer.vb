Partial Class frmControlWizard_WhichLoci
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstLociBaseline As System.Windows.Forms.ListBox
    Friend WithEvents lstLociToUse As System.Windows.Forms.ListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdAllLoci As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lstLociBaseline = New System.Windows.Forms.ListBox
        Me.lstLociToUse = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdAllLoci = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lstLociBaseline
        '
        Me.lstLociBaseline.Location = New System.Drawing.Point(32, 176)
        Me.lstLociBaseline.Name = "lstLociBaseline"
        Me.lstLociBaseline.Size = New System.Drawing.Size(152, 238)
        Me.lstLociBaseline.TabIndex = 0
        '
        'lstLociToUse
        '
        Me.lstLociToUse.Location = New System.Drawing.Point(296, 176)
        Me.lstLociToUse.Name = "lstLociToUse"
        Me.lstLociToUse.Size = New System.Drawing.Size(152, 238)
        Me.lstLociToUse.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Loci in Baseline"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(296, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Loci to use"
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
        'cmdAllLoci
        '
        Me.cmdAllLoci.Location = New System.Drawing.Point(208, 336)
        Me.cmdAllLoci.Name = "cmdAllLoci"
        Me.cmdAllLoci.Size = New System.Drawing.Size(64, 32)
        Me.cmdAllLoci.TabIndex = 6
        Me.cmdAllLoci.Text = "All -->"
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(208, 216)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(64, 32)
        Me.cmdAdd.TabIndex = 7
        Me.cmdAdd.Text = "-->"
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(208, 264)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(64, 32)
        Me.cmdRemove.TabIndex = 8
        Me.cmdRemove.Text = "<--"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(288, 104)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Select the loci that you want to use in simulations, and use the arrow button to " & _
            "add them to the list on the right."
        '
        'frmControlWizard_WhichLoci
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(472, 437)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdAllLoci)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstLociToUse)
        Me.Controls.Add(Me.lstLociBaseline)
        Me.Name = "frmControlWizard_WhichLoci"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Control/Mixture File Wizard: Which loci to include?"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
