''' <summary>
''' A modal dialog that gathers the settings for a fishery mixture simulation and writes them into
''' the CGSISimulationControl handed to the constructor. The Load handler uses
''' Control.Baseline.FileName, so the control must already hold a loaded baseline before the form is
''' shown. Choosing the fishery file reads it at once through Control.ReadFISHERYFile, which fills
''' FisheryProportionsControl for the preview. cmdOK_Click then checks the mixture size, the
''' simulation count, the output name, the optional sample-size file and the fishery file, in that
''' order. Only when every check passes is blnOK set to True, and the caller reads blnOK after the
''' form closes or hides.
''' </summary>
Public Class frmControlAssignment
    ''' <summary>
    ''' Result flag for the caller. It is reset on Load, and only the final step of cmdOK_Click sets
    ''' it True.
    ''' </summary>
    Public blnOK As Boolean

    Private mstrOutFolder As String

    ''' <summary>
    ''' Shared settings object. It is set by the constructor and filled in place, so the caller sees
    ''' every value this form writes.
    ''' </summary>
    Public Control As CGSISimulationControl

    ''' <summary>
    ''' Resets the result, defaults to one sample size for all populations with the file controls
    ''' disabled, and shows only the folder name of the baseline file. For example, C:\data\base.txt
    ''' shows "data".
    ''' </summary>
    Private Sub frmControlAssignment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        blnOK = False

        radSameSampleSizes.Checked = True

        'default this button to being disabled because of the default state
        cmdOpenSampleSizeFile.Enabled = False

        lblSampleSizeFolder.Enabled = False
        lblSampleSizeFile.Enabled = False
        lblFileSampleSizes.Enabled = False
        lblFolderSampleSizes.Enabled = False

        lblSampleSizeFolder.Text = "<None selected>"
        lblSampleSizeFile.Text = "<None selected>"

        lblMixtureProportionsFolder.Text = "<None selected>"

        Dim di As System.IO.DirectoryInfo
        di = System.IO.Directory.GetParent(Control.Baseline.FileName)
        lblOutputFolder.Text = di.Name


    End Sub

    ''' <summary>
    ''' Each failed check exits and leaves the form open with blnOK False. Choosing Cancel in some
    ''' of the prompts closes the form instead. Control.NMixture and NSimulations are assigned
    ''' before their range checks, so a rejected value stays in Control.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click


        Dim result As DialogResult
        'get the number of individuals to sample from the MIXTURE (FISHERY)
        Try
            ' CInt throws on non-numeric text, which the Catch below handles. It rounds decimals,
            ' so "12.7" becomes 13.
            Control.NMixture = CInt(txtNMixture.Text)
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

        'get the number of simulations to run
        Try
            Control.NSimulations = CInt(txtNSimulations.Text)
            Me.Update()
            If Control.NSimulations < 1 Then
                result = MessageBox.Show("Please specify how many SIMULATIONS you would like to perform.", "ONCOR - 100% Simulation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                If result = DialogResult.Cancel Then
                    Me.Close()
                End If
                Exit Sub
            End If
        Catch
            MessageBox.Show("Unable to determine how many simulations to perform.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        'check that they provided an output file name
        If txtOutputFile.Text = "" Then
            MessageBox.Show("Please provide a name for an OUTPUT file.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        Else
            ' The output folder is the one chosen in the save dialog, or the baseline folder if
            ' none was chosen. The text box supplies only the file name, so baseline
            ' C:\data\base.txt and "out" give C:\data\out.
            If ControlSaveFileDialog.FileName <> "" Then
                Dim di As System.IO.DirectoryInfo
                di = System.IO.Directory.GetParent(ControlSaveFileDialog.FileName)
                Control.strOutFile = di.FullName & "\" & txtOutputFile.Text
            Else
                Dim di As System.IO.DirectoryInfo
                di = System.IO.Directory.GetParent(Control.Baseline.FileName)
                Control.strOutFile = di.FullName & "\" & txtOutputFile.Text
            End If
            ' Mid is 1-based, so a start of Length-3 picks the fourth character from the end,
            ' testing for a three-letter extension. "C:\data\out" has "\" there and becomes
            ' "C:\data\out.txt", while "out.csv" is kept as it is.
            If Mid(Control.strOutFile, Control.strOutFile.Length - 3, 1) <> "." Then
                Control.strOutFile = Control.strOutFile & ".txt"
            End If
        End If

        If Me.radOpenSampleSizeFile.Checked Then
            ' The dialog's FileName stays empty if no sample-size file was chosen through
            ' cmdOpenSampleSizeFile_Click.
            Control.SampleSizesFile = ControlOpenFileDialog.FileName
            If Control.SampleSizesFile = "" Then
                MessageBox.Show("If you want to use sample sizes from file, you need to select the file.", "ONCOR - 100% Simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        'if they did not specify a FISHERY, exit this procedure
        If ControlOpenFileDialog_Fishery.FileName = "" Then
            ' cmdSelectMixtureProportionsFile_Click clears this FileName when the file cannot be
            ' read. An empty name here therefore means either no choice was made or the chosen
            ' file was unreadable.
            MessageBox.Show("You need to select a file containing the parametric mixture proportions in the FISHERY.", "ONCOR - Realistic fishery simulation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        blnOK = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' The ShowDialog result is not checked. FileName decides whether to update the display: the
    ''' text box gets the bare name and the label gets the folder name, and cmdOK_Click rebuilds the
    ''' full path from FileName.
    ''' </summary>
    Private Sub cmdOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutput.Click
        With ControlSaveFileDialog
            .Filter = "Text file | *.txt"
            .OverwritePrompt = True
            .Title = "Specify a file to save OUTPUT to"
            .ShowDialog()
        End With

        If ControlSaveFileDialog.FileName <> "" Then
            txtOutputFile.Text = kalinowski_library.Strings.Strings_FileNameFromPath(ControlSaveFileDialog.FileName)
            Dim di As System.IO.DirectoryInfo
            di = System.IO.Directory.GetParent(ControlSaveFileDialog.FileName)
            lblOutputFolder.Text = di.Name
        End If
    End Sub


    ''' <summary>
    ''' Only the names are displayed here. cmdOK_Click later takes the full path from
    ''' ControlOpenFileDialog.FileName when the file option is selected.
    ''' </summary>
    Private Sub cmdOpenSampleSizeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenSampleSizeFile.Click
        With ControlOpenFileDialog
            .Filter = "Text file | *.txt"
            .CheckPathExists = True
            .Title = "Which file contains the SAMPLE SIZES?"
            .ShowDialog()
        End With

        If ControlOpenFileDialog.FileName <> "" Then
            lblSampleSizeFile.Text = kalinowski_library.Strings.Strings_FileNameFromPath(ControlOpenFileDialog.FileName)
            Dim di As System.IO.DirectoryInfo
            di = System.IO.Directory.GetParent(ControlOpenFileDialog.FileName)
            lblSampleSizeFolder.Text = di.Name
        End If
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form and the values already written to Control remain
    ''' available to the caller.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.blnOK = False
        Me.Hide()
    End Sub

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

    Private Sub ControlSaveFileDialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ControlSaveFileDialog.FileOk

    End Sub

    ''' <summary>
    ''' Picks the fishery file, shows its name and folder, and reads it into Control right away. The
    ''' labels are updated before the read, so they still show the file if the read fails.
    ''' </summary>
    Private Sub cmdSelectMixtureProportionsFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMixtureProportionsFile.Click
        Dim strFisheryBuilder As New System.Text.StringBuilder
        Dim i As Integer

        'allow user to select an INPUT file for the FISHERY information
        With ControlOpenFileDialog_Fishery
            .Filter = "Text file | *.txt"
            .CheckPathExists = True
            .Title = "Which file contains the parametric stock proportions for the FISHERY?"
            .ShowDialog()
        End With

        If ControlOpenFileDialog_Fishery.FileName = "" Then Exit Sub
        lblMixtureProportionsFile.Text = kalinowski_library.Strings.Strings_FileNameFromPath(ControlOpenFileDialog_Fishery.FileName)
        Dim di As System.IO.DirectoryInfo
        di = System.IO.Directory.GetParent(ControlOpenFileDialog_Fishery.FileName)
        lblMixtureProportionsFolder.Text = di.Name

        'read the FISHERY file here; a file that can't be read is not kept as the choice
        If Control.ReadFISHERYFile(ControlOpenFileDialog_Fishery.FileName) = False Then
            ' Clearing FileName makes cmdOK_Click reject the choice.
            ControlOpenFileDialog_Fishery.FileName = ""
            Exit Sub
        End If

        If ControlOpenFileDialog_Fishery.FileName <> "" Then
            For i = 0 To Control.Baseline.NPops - 1
                ' Writes one line per baseline population: the ID padded to the longest ID length,
                ' a tab, then the proportion with at most four decimals. For example, 0.12345
                ' shows as "0.1235" and 0.5 as "0.5".
                strFisheryBuilder.Append(Control.Baseline.PopIDs(i).PadRight(Control.Baseline.MaxLengthPopRUID) & vbTab & Format(Control.FisheryProportionsControl(i), "0.####") & vbCrLf)
            Next

            txtMixtureProportions.Text = strFisheryBuilder.ToString
        End If

        ' A value of 2 or more in Control.NMixture is copied into the text box and locked.
        ' cmdOK_Click parses that box back into NMixture, so the two stay equal.
        If Control.NMixture >= 2 Then
            txtNMixture.Text = CStr(Control.NMixture)
            txtNMixture.Enabled = False
        Else
            txtNMixture.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Stores the caller's control object. It must be non-null with a loaded Baseline, because the
    ''' Load handler reads Baseline.FileName.
    ''' </summary>
    Public Sub New(ByRef mmcontrol As CGSISimulationControl)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Control = mmcontrol
    End Sub
End Class
