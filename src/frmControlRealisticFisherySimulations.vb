' Collects the settings for a realistic fishery simulation and writes them onto the simulation
' control passed to the constructor. The constructor stores that control and clears blnOK, and
' Load sets the default view. The picker buttons fill the folder and file labels. Choosing the
' mixture proportions file has the control read it, then lists each population's proportion. OK
' checks the mixture size, simulation count, output name, sample-size file and fishery file in
' that order, writing values to the control as it goes. blnOK is set only when every check passes.
Option Explicit On
Public Class frmControlRealisticFisherySimulations

    ''' <summary>
    ''' True only after cmdOK_Click passes all its checks; Cancel and every early exit leave it
    ''' False.
    ''' </summary>
    Public blnOK As Boolean
    Private mstrOutFolder As String 'Full path to Oncor home folder

    'The control passed to this object
    Public Control As CGSISimulationControl


    ''' <summary>
    ''' Keeps the control whose fields the OK handler fills in, and starts with blnOK False so
    ''' closing the form without OK reports no valid settings.
    ''' </summary>
    Public Sub New(ByRef mmcontrol As CGSISimulationControl)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Control = mmcontrol
        blnOK = False

    End Sub


    ''' <summary>
    ''' Starts with equal sample sizes, so the sample-size file picker and its labels stay disabled
    ''' until the file option is chosen.
    ''' </summary>
    Private Sub frmRealisticFisherySimulationsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dInfo As System.IO.DirectoryInfo
        radSameSampleSizes.Checked = True
        cmdOpenSampleSizeFile.Enabled = False
        lblSampleSizeFolder.Enabled = False
        lblSampleSizeFile.Enabled = False
        lblFileSampleSizes.Enabled = False
        lblFolderSampleSizes.Enabled = False
        lblSampleSizeFolder.Text = "<None selected>"
        lblSampleSizeFile.Text = "<None selected>"
        lblMixtureProportionsFolder.Text = "<None selected>"


        ' GetParent of the baseline file path gives its containing folder; the label shows only
        ' that folder's last name, matching the default output folder used by OK.
        dInfo = System.IO.Directory.GetParent(Control.Baseline.FileName)
        lblOutputFolder.Text = dInfo.Name 'Set the default output folder to the same folder as the current baseline control file
    End Sub

    '-- If user does not press cancel, set the parameters for the object that
    '-- will perform the simulation
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim dInfo As System.IO.DirectoryInfo
        Dim response As DialogResult

        ' CInt throws on text that is not a number, such as an empty box, and the Catch reports
        ' it; numeric text with decimals is rounded rather than rejected.
        Try
            Control.NMixture = CInt(txtNMixture.Text)
            If Control.NMixture < 1 Then
                response = MessageBox.Show("Please indicate how many individuals you want to sample from the FISHERY.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                ' Cancel closes the form with blnOK still False, while OK returns to the form for
                ' correction.
                If response = DialogResult.Cancel Then
                    Me.Close()
                End If
                Exit Sub
            End If
        Catch
            response = MessageBox.Show("The number of individuals to sample from the FISHERY is not a valid number.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
            If response = DialogResult.Cancel Then
                Me.Close()
            End If
            Exit Sub
        End Try

        ' NMixture has already been written to the control here and stays there even if a later
        ' check fails.
        Try
            Control.NSimulations = CInt(txtNSimulations.Text)
            Me.Update()

            If Control.NSimulations < 1 Then
                response = MessageBox.Show("Please specify how many SIMULATIONS you would like to perform.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                If response = DialogResult.Cancel Then
                    Me.Close()
                End If
                Exit Sub
            End If

        Catch
            MessageBox.Show("Unable to determine how many simulations to perform.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        If txtOutputFile.Text = "" Then
            MessageBox.Show("Please provide a name for an OUTPUT file.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' A folder chosen through the save dialog takes priority; otherwise the output goes beside
        ' the baseline file. The file name always comes from the text box, so edits made after
        ' browsing are used.
        If ControlSaveFileDialog.FileName <> "" Then
            dInfo = System.IO.Directory.GetParent(ControlSaveFileDialog.FileName)
            Control.strOutFile = dInfo.FullName & "\" & txtOutputFile.Text
        Else
            dInfo = System.IO.Directory.GetParent(Control.Baseline.FileName)
            Control.strOutFile = dInfo.FullName & "\" & txtOutputFile.Text
        End If

        ' Mid is 1-based, so this tests the fourth character from the end. For "C:\out\run.txt"
        ' (length 14), position 11 is ".", so the name is kept. "run" or "run.xlsx" have no dot
        ' there and get ".txt" appended.
        If Mid(Control.strOutFile, Control.strOutFile.Length - 3, 1) <> "." Then
            Control.strOutFile = Control.strOutFile & ".txt"
        End If

        ' The sample-size file is required only when the file option is selected; with equal sizes
        ' SampleSizesFile is left untouched.
        If radOpenSampleSizeFile.Checked Then
            Control.SampleSizesFile = ControlOpenFileDialog.FileName
            If Control.SampleSizesFile = "" Then
                MessageBox.Show("If you want to use sample sizes from file, you need to select the file.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        ' An empty name covers both no selection and a file that failed to read, because the
        ' mixture handler clears the name on failure.
        If ControlOpenFileDialog_Fishery.FileName = "" Then
            MessageBox.Show("You need to select a file containing the parametric mixture proportions in the FISHERY.", "ONCOR - Realistic fishery simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        blnOK = True

        Me.Close()

    End Sub

    'Allows user to find a file or folder for OUTPUT to be saved too
    Private Sub cmdOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutput.Click
        Dim dInfo As System.IO.DirectoryInfo
        With ControlSaveFileDialog
            .Filter = "Text file | *.txt"
            .OverwritePrompt = True
            .Title = "Specify a file to save OUTPUT to"
            .ShowDialog()
        End With

        ' Fills the name box and folder label only when the dialog holds a file name.
        If ControlSaveFileDialog.FileName <> "" Then
            txtOutputFile.Text = kalinowski_library.Strings.Strings_FileNameFromPath(ControlSaveFileDialog.FileName)
            dInfo = System.IO.Directory.GetParent(ControlSaveFileDialog.FileName)
            lblOutputFolder.Text = dInfo.Name
        End If
    End Sub
    Private Sub cmdOpenSampleSizeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenSampleSizeFile.Click
        Dim dInfo As System.IO.DirectoryInfo
        With ControlOpenFileDialog
            .Filter = "Text file | *.txt"
            .CheckPathExists = True
            .Title = "Which file contains the SAMPLE SIZES?"
            .ShowDialog()
        End With
        If ControlOpenFileDialog.FileName <> "" Then
            lblSampleSizeFile.Text = kalinowski_library.Strings.Strings_FileNameFromPath(ControlOpenFileDialog.FileName)
            dInfo = System.IO.Directory.GetParent(ControlOpenFileDialog.FileName)
            lblSampleSizeFolder.Text = dInfo.Name
        End If
    End Sub

    ''' <summary>
    ''' Hides the form instead of closing it, with blnOK False, so nothing chosen here counts as
    ''' accepted.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        blnOK = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Enables the picker and its labels so a sample-size file can be chosen;
    ''' radSameSampleSizes_CheckedChanged disables them again.
    ''' </summary>
    Private Sub radOpenSampleSizeFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOpenSampleSizeFile.CheckedChanged
        cmdOpenSampleSizeFile.Enabled = True
        lblSampleSizeFolder.Enabled = True
        lblSampleSizeFile.Enabled = True
        lblFileSampleSizes.Enabled = True
        lblFolderSampleSizes.Enabled = True
    End Sub

    Private Sub lblFileSampleSizes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFileSampleSizes.Click

    End Sub

    Private Sub radSameSampleSizes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSameSampleSizes.CheckedChanged
        cmdOpenSampleSizeFile.Enabled = False
        lblSampleSizeFolder.Enabled = False
        lblSampleSizeFile.Enabled = False
        lblFileSampleSizes.Enabled = False
        lblFolderSampleSizes.Enabled = False
    End Sub

    Private Sub ControlSaveFileDialog_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ControlSaveFileDialog.FileOk

    End Sub

    Private Sub cmdSelectMixtureProportionsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMixtureProportionsFile.Click
        Dim strB As New System.Text.StringBuilder
        Dim dInfo As System.IO.DirectoryInfo
        Dim i As Integer

        'allow user to select an INPUT file for the FISHERY information
        With ControlOpenFileDialog_Fishery
            .Filter = "Text file | *.txt"
            .CheckPathExists = True
            .Title = "Which file contains the parametric stock proportions for the FISHERY?"
            .ShowDialog()
        End With

        ' Nothing changes if no file name is held after the dialog.
        If ControlOpenFileDialog_Fishery.FileName = "" Then Exit Sub
        lblMixtureProportionsFile.Text = kalinowski_library.Strings.Strings_FileNameFromPath(ControlOpenFileDialog_Fishery.FileName)
        dInfo = System.IO.Directory.GetParent(ControlOpenFileDialog_Fishery.FileName)
        lblMixtureProportionsFolder.Text = dInfo.Name
        ' The labels already show the new file even when reading fails, and the list below keeps
        ' its earlier content. The file is not kept as the choice, so OK asks for another.
        If Control.ReadFISHERYFile(ControlOpenFileDialog_Fishery.FileName) = False Then
            ControlOpenFileDialog_Fishery.FileName = ""
            Exit Sub
        End If

        'Fill in sample proportions
        If ControlOpenFileDialog_Fishery.FileName <> "" Then
            ' One line per baseline population, in index order. IDs are padded to MaxLengthPopRUID
            ' so the tab-separated proportions line up; "0.####" shows up to four decimals, e.g.
            ' 0.25 as "0.25" and 1/3 as "0.3333".
            For i = 0 To Control.Baseline.NPops - 1
                strB.Append(Control.Baseline.PopIDs(i).PadRight(Control.Baseline.MaxLengthPopRUID) & vbTab & Format(Control.FisheryProportionsControl(i), "0.####") & vbCrLf)
            Next i
            txtMixtureProportions.Text = strB.ToString
        End If

        ' A control NMixture of 2 or more is shown and locked so it cannot be edited. Below 2 the
        ' box stays editable and OK takes the typed value.
        If Control.NMixture >= 2 Then
            txtNMixture.Text = CStr(Control.NMixture)
            txtNMixture.Enabled = False
        Else
            txtNMixture.Enabled = True
        End If

    End Sub
End Class
