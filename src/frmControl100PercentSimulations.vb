' Dialog that collects the settings for a 100% simulation run into the shared Control object,
' listing the populations found in Baseline. Control and Baseline must be assigned before the form
' loads, because Load reads both. Load sizes Control.UsePop to one flag per baseline population
' and checks them all. The list and its buttons then keep those flags matched to the check boxes.
' OK validates the entries, builds the output path and sets blnOK to True only when every check
' passes, so the caller should read blnOK after the dialog closes.
Imports kalinowski_library.Strings

Public Class frmControl100PercentSimulations
    Public Control As CGSISimulationControl
    Public Baseline As CBaselineMixture
    ''' <summary>
    ''' Load resets this to False, and only the final step of cmdOK_Click sets it to True. Every
    ''' other exit from the dialog leaves it False.
    ''' </summary>
    Public blnOK As Boolean
    Private mstrOutFolder As String


    Private Sub frmControl100PercentSimulations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnOK = False

        ' ReDim without Preserve discards any earlier flags. Each index here matches the same item
        ' index in chkPops, because items are added in baseline order below.
        ReDim Control.UsePop(Baseline.NPops - 1)

        chkPops.Items.Clear()

        'Show baseline populations
        For N As Integer = 0 To Baseline.NPops - 1
            chkPops.Items.Add(Baseline.PopIDs(N))
            chkPops.SetItemChecked(N, True)
            Control.UsePop(N) = True
        Next

        lblNPops.Text = CStr(chkPops.CheckedIndices.Count) & " populations selected"
        radSameSampleSizes.Checked = True
        cmdOpenSampleSizeFile.Enabled = False
        lblSampleSizeFolder.Enabled = False
        lblSampleSizeFile.Enabled = False
        lblFileSampleSizes.Enabled = False
        lblFolderSampleSizes.Enabled = False

        lblSampleSizeFolder.Text = "(None selected)"
        lblSampleSizeFile.Text = "(None selected)"

        'Extract out folder name
        Dim myDirectory As System.IO.DirectoryInfo
        ' The baseline file's folder is the default output folder until the user picks a file with
        ' cmdOutput.
        myDirectory = System.IO.Directory.GetParent(Baseline.FileName)
        Me.lblOutputFolder.Text = myDirectory.Name

    End Sub

    Private Sub cmdAllBaselinePops_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAllBaselinePops.Click
        Dim N As Integer

        For N = 0 To Baseline.NPops - 1
            chkPops.SetItemChecked(N, True)
            Control.UsePop(N) = True
        Next

        lblNPops.Text = CStr(chkPops.CheckedIndices.Count) & " populations selected"
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim result As DialogResult
        Dim myDirectory As System.IO.DirectoryInfo

        'Check that the number of fishery fish is a valid number
        Try
            ' CInt throws on non-numeric text, which the Catch handles. It also rounds fractions,
            ' for example "2.5" becomes 2. In either message box, Cancel closes the form with
            ' blnOK still False, while OK returns to editing.
            Control.NMixture = CInt(Me.txtNMixture.Text)
            If Control.NMixture < 1 Then
                result = MessageBox.Show("Please indicate how many individuals you want to sample from the FISHERY.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                If result = DialogResult.Cancel Then
                    Me.Close()
                End If
                Exit Sub
            End If
        Catch
            result = MessageBox.Show("The number of individuals to sample from the FISHERY is not a valid number.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            If result = DialogResult.Cancel Then
                Me.Close()
            End If
            Exit Sub
        End Try

        'Check that the number of simulations is a valid number
        Try
            Control.NSimulations = CInt(Me.txtNSimulations.Text)
            Me.Update()

            If Control.NSimulations < 1 Then
                result = MessageBox.Show("Please specify how many SIMULATIONS you would like to perform.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                If result = DialogResult.Cancel Then
                    Me.Close()
                End If
                Exit Sub
            End If
        Catch
            result = MessageBox.Show("Unable to determine how many simulations to perform.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

            If result = DialogResult.Cancel Then
                Me.Close()
            End If
            Exit Sub
        End Try

        'Check that some populations are selected
        If chkPops.CheckedIndices.Count = 0 Then
            MessageBox.Show("You need to select some populations to simulate data from." & ControlChars.NewLine & ControlChars.NewLine & "Press 'Cancel' to quit.", "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Check that the name for the OUTPUT file is specified
        If txtOutputFile.Text = "" Then
            MessageBox.Show("Please provide a name for an OUTPUT file.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Extract out folder name
        If Me.ControlSaveFileDialog.FileName <> "" Then
            myDirectory = System.IO.Directory.GetParent(ControlSaveFileDialog.FileName)
            Control.strOutFile = myDirectory.FullName & "\" & txtOutputFile.Text
        Else
            myDirectory = System.IO.Directory.GetParent(Baseline.FileName)
            Control.strOutFile = myDirectory.FullName & "\" & txtOutputFile.Text
        End If

        'Add '.txt' to FILENAME if no '.' at end
        If Mid(Control.strOutFile, Control.strOutFile.Length - 3, 1) <> "." Then
            Control.strOutFile &= ".txt"
        End If

        If radOpenSampleSizeFile.Checked = True Then
            ' The file name is only taken when the file option is selected. Otherwise
            ' SampleSizesFile keeps whatever value it already held.
            Control.SampleSizesFile = Me.ControlOpenFileDialog.FileName
            If Control.SampleSizesFile = "" Then
                MessageBox.Show("If you want to use sample sizes from file, you need to select the file.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        blnOK = True
        Me.Close()
    End Sub

    Private Sub cmdOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutput.Click
        Dim myDirectory As System.IO.DirectoryInfo

        With ControlSaveFileDialog
            .Filter = "Text file | *.txt"
            .OverwritePrompt = True
            .Title = "Specify a file to save OUTPUT to"
            .ShowDialog()
        End With

        If ControlSaveFileDialog.FileName <> "" Then
            ' Only the file name goes into the text box. The folder stays in the dialog's FileName
            ' and is read again in cmdOK_Click.
            txtOutputFile.Text = Strings_FileNameFromPath(ControlSaveFileDialog.FileName)

            'Extract out folder name
            myDirectory = System.IO.Directory.GetParent(ControlSaveFileDialog.FileName)
            Me.lblOutputFolder.Text = myDirectory.Name
        End If
    End Sub

    Private Sub chkPops_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPops.SelectedIndexChanged
        ' Sets every population's flag from its check box, and the selected count, after each
        ' click in the list.
        For PopNum As Integer = 0 To chkPops.Items.Count - 1
            ' The item index equals the population index, because Load added the items in baseline
            ' order.
            Control.UsePop(PopNum) = chkPops.GetItemChecked(PopNum)
        Next

        lblNPops.Text = CStr(chkPops.CheckedIndices.Count) & " populations selected"
    End Sub

    Private Sub cmdOpenSampleSizeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenSampleSizeFile.Click
        Dim myDirectory As System.IO.DirectoryInfo

        With ControlOpenFileDialog
            .Filter = "Text file | *.txt"
            .CheckPathExists = True
            .Title = "Which file contains the SAMPLE SIZES?"
            .ShowDialog()
        End With

        If ControlOpenFileDialog.FileName <> "" Then
            ' The chosen path stays in ControlOpenFileDialog.FileName, and cmdOK_Click copies it
            ' into Control.SampleSizesFile from there.
            lblSampleSizeFile.Text = Strings_FileNameFromPath(Me.ControlOpenFileDialog.FileName)

            'Extract out folder name
            myDirectory = System.IO.Directory.GetParent(Me.ControlOpenFileDialog.FileName)
            Me.lblSampleSizeFolder.Text = myDirectory.Name
        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' The dialog is hidden with blnOK False, so the caller can tell the settings were not
        ' accepted.
        blnOK = False
        Me.Hide()
    End Sub

    Private Sub cmdClearPops_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearPops.Click
        Dim N As Integer

        For N = 0 To Baseline.NPops - 1
            chkPops.SetItemChecked(N, False)
            Control.UsePop(N) = False
        Next

        ' Every box was just unchecked, so the count is known to be zero without reading
        ' CheckedIndices.
        lblNPops.Text = "0 populations selected"
    End Sub

    Private Sub radOpenSampleSizeFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOpenSampleSizeFile.CheckedChanged
        ' Load starts with these controls disabled and the same-sizes option selected.
        ' radSameSampleSizes_CheckedChanged disables them again when that option is chosen.
        cmdOpenSampleSizeFile.Enabled = True
        lblSampleSizeFolder.Enabled = True
        lblSampleSizeFile.Enabled = True
        lblFileSampleSizes.Enabled = True
        lblFolderSampleSizes.Enabled = True
    End Sub

    Private Sub lblFileSampleSizes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFileSampleSizes.Click

    End Sub

    Private Sub radSameSampleSizes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSameSampleSizes.CheckedChanged
        ' The file choice in ControlOpenFileDialog is kept when these controls are disabled, but
        ' cmdOK_Click ignores it unless the file option is checked.
        cmdOpenSampleSizeFile.Enabled = False
        lblSampleSizeFolder.Enabled = False
        lblSampleSizeFile.Enabled = False
        lblFileSampleSizes.Enabled = False
        lblFolderSampleSizes.Enabled = False
    End Sub
End Class
