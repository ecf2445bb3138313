' A dialog for choosing how the baseline sample size is set, offered as three option buttons. The
' text box for a typed value is shown only while btnConstantSize is chosen. blnOK tells the
' caller, once the form has closed, whether it was dismissed with OK (True) or with Cancel
' (False).
Option Explicit On 
Public Class frmControlWizard_BaselineN
    Inherits System.Windows.Forms.Form
    Public blnOK As Boolean


    Private Sub btnSameAsBaseline_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSameAsBaseline.CheckedChanged

        ' Clearing the box means a value typed earlier under the constant option does not linger
        ' once another option is picked.
        txtBaselineN.Text = vbNullString
        txtBaselineN.Visible = False

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        blnOK = False
        Me.Close()
    End Sub

    Private Sub frmControlWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checking this button raises its CheckedChanged handler, which also clears and hides the
        ' box, so the form opens on this option.
        btnSameAsBaseline.Checked = True
        txtBaselineN.Visible = False
        blnOK = False
    End Sub

    Private Sub btnCustomSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomSize.CheckedChanged

        txtBaselineN.Visible = False

    End Sub

    Private Sub btnConstantSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConstantSize.CheckedChanged

        ' The box starts empty each time this option is picked, so the user types a fresh value.
        txtBaselineN.Text = vbNullString
        txtBaselineN.Visible = True

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        blnOK = True
        Me.Close()

    End Sub

End Class
