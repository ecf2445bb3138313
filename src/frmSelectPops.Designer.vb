<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectPops
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkPops As System.Windows.Forms.CheckedListBox

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblSelectPops As System.Windows.Forms.Label
    Friend WithEvents cmdAllBaselinePops As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdAllBaselinePops = New System.Windows.Forms.Button
        Me.lblSelectPops = New System.Windows.Forms.Label
        Me.chkPops = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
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
        Me.cmdAllBaselinePops.Location = New System.Drawing.Point(35, 64)
        Me.cmdAllBaselinePops.Name = "cmdAllBaselinePops"
        Me.cmdAllBaselinePops.Size = New System.Drawing.Size(64, 32)
        Me.cmdAllBaselinePops.TabIndex = 6
        Me.cmdAllBaselinePops.Text = "Select All"
        '
        'lblSelectPops
        '
        Me.lblSelectPops.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectPops.Location = New System.Drawing.Point(32, 16)
        Me.lblSelectPops.Name = "lblSelectPops"
        Me.lblSelectPops.Size = New System.Drawing.Size(296, 28)
        Me.lblSelectPops.TabIndex = 10
        Me.lblSelectPops.Text = "Which populations do you want to simulate data from?"
        '
        'chkPops
        '
        Me.chkPops.CheckOnClick = True
        Me.chkPops.FormattingEnabled = True
        Me.chkPops.Location = New System.Drawing.Point(35, 120)
        Me.chkPops.Name = "chkPops"
        Me.chkPops.Size = New System.Drawing.Size(413, 394)
        Me.chkPops.TabIndex = 11
        Me.chkPops.TabStop = False
        '
        'frmSelectPops
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(486, 547)
        Me.Controls.Add(Me.chkPops)
        Me.Controls.Add(Me.lblSelectPops)
        Me.Controls.Add(Me.cmdAllBaselinePops)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmSelectPops"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ONCOR"
        Me.ResumeLayout(False)

    End Sub
End Class
