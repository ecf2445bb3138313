' Drives a Windows Forms front end for genetic stock identification built around one shared
' CBaselineMixture, mData, which holds a baseline loaded from a GENEPOP file and, optionally, a
' mixture and reporting groups. Analysis handlers call OpenBaseline or OpenMixtureFile when data
' is missing and stop when those return False. Simulation handlers build a CGSISimulationControl
' and let it gather settings. They then repeatedly bootstrap a new CBaselineMixture from mData,
' run its EM mixture estimator and collect per-population results, plus per-group results when
' NGroups > 0. Results are assembled in StringBuilders, shown in rtbOutput and passed to
' FileProcedures.Files_WriteToFile, while pbarONCOR and lblStatus report progress.
Imports kalinowski_library
Imports kalinowski_library.Statistics
Imports kalinowski_library.FileProcedures
Imports kalinowski_library.Sorting
Imports System.Text
Public Class frmONCORMain

    ''' <summary>
    ''' The baseline that all menu handlers share. It is Nothing until OpenBaseline succeeds, and
    ''' again after a failed read or Close Baseline, which is why handlers test it and reopen before
    ''' use. Mixture data and reporting groups are loaded into this same object rather than kept
    ''' separately.
    ''' </summary>
    Private mData As CBaselineMixture
    ''' <summary>
    ''' Entry point of the program. STAThread puts the UI thread in a single-threaded apartment,
    ''' which Windows Forms needs for file dialogs and for the Clipboard calls in the copy command.
    ''' Application.Run shows the default My.Forms instance and returns when it closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(My.Forms.frmONCORMain)
    End Sub
    ''' <summary>
    ''' Asks for a baseline file and loads it into a fresh CBaselineMixture. Returns True on success
    ''' and False when the user cancels or the read fails, so callers can write "open if missing,
    ''' otherwise stop".
    ''' </summary>
    Public Function OpenBaseline() As Boolean
        ' Activate, Refresh and Update repaint the form before the modal dialog opens, so the
        ' window behind it is not left half drawn.
        Me.Activate()
        Me.Refresh()
        Me.Update()
        Dim OpenDialog As New OpenFileDialog
        With OpenDialog
            .Title = "Open BASELINE file."
            .CheckFileExists = True
            .ShowDialog()
        End With
        ' A cancelled dialog leaves FileName as the empty string, and that is the only cancel test
        ' made here; the result of ShowDialog is not inspected.
        Dim strFileToOpen As String = OpenDialog.FileName
        ' Nothing returned from a Boolean function converts to False, so a cancel reports the same
        ' result as a failed read.
        If strFileToOpen = "" Then Return Nothing
        lblStatus.Text = "Opening " & strFileToOpen
        Me.Activate()
        Me.Update()

        ' The new object is assigned before reading, so any previous baseline, mixture and
        ' reporting groups are dropped even when this read fails.
        mData = New CBaselineMixture
        If mData.ReadGENEPOPFile(strFileToOpen) = False Then
            ' Clearing mData on failure keeps the rule that a non-Nothing mData holds a baseline
            ' that was read successfully.
            mData = Nothing
            Return False
        End If

        ' The baseline tab shows the file name, the ID, the time of loading and the genotypes as
        ' text.
        Me.rtbBaseline.Text = mData.FileName & vbCrLf & _
                              mData.ID & vbCrLf & _
                              Now() & vbCrLf & vbCrLf & _
                              mData.GenotypesToString

        lblStatus.Text = "Ready"
        Me.Update()
        Return True
    End Function

    ''' <summary>
    ''' Menu entry that only forwards to OpenBaseline; the True/False result is not needed here.
    ''' </summary>
    Private Sub OpenBaselineFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenBaselineFileToolStripMenuItem.Click
        OpenBaseline()
    End Sub
    Private Sub OpenMixtureFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenMixtureFile()
    End Sub
    ''' <summary>
    ''' Loads a mixture into the existing mData, so a baseline must already be open; every caller in
    ''' this form checks mData first. Returns True only when the mixture was read and displayed. A
    ''' cancel returns False directly, and a failed read leaves through Exit Function with the
    ''' Boolean default of False.
    ''' </summary>
    Private Function OpenMixtureFile() As Boolean
        Dim OpenDialog As New OpenFileDialog
        With OpenDialog
            .CheckFileExists = True
            .Title = "Open a MIXTURE file."
            .ShowDialog()
        End With
        Dim strFileToOpen As String = OpenDialog.FileName
        If strFileToOpen = "" Then Return False
        ' Repaints the form after the dialog closes and before the read, which may be slow.
        With Me : .Update() : .Refresh() : End With
        If mData.OpenMixtureGENEPOP(strFileToOpen) = False Then Exit Function

        Me.rtbMixture.Text = mData.MixtureFile & vbCrLf & _
                              mData.MixtureID & vbCrLf & _
                              Now() & vbCrLf & vbCrLf & _
                              mData.MixtureGenotypesToString

        ' Switches to the mixture tab so the user sees the data just loaded.
        Me.tabsData.SelectedTab = tabMixture
        Return True
    End Function

    Private Sub frmONCORMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Update()
    End Sub
    ''' <summary>
    ''' 100 percent simulations with raw output, written line by line to control.strOutFile. For
    ''' simulation i and each used population j, it bootstraps a fishery made only of population j
    ''' and estimates it with EM. It writes the estimate for j itself and, when groups exist, one
    ''' row per reporting group. The progress bar advances once per simulation, not once per
    ''' population.
    ''' </summary>
    Private Sub OneHundredPercentSimulations_OutputRawData(ByRef control As CGSISimulationControl)
        ' Assigning Now() to a String stores its text once, so every group row in this run carries
        ' the same start stamp.
        Dim dtmTimeNow As String = Now()
        Dim nSimulations As Integer = control.NSimulations
        Dim UsePop() As Boolean = control.UsePop
        Dim strOutFile As String = control.strOutFile
        Dim nMix As Integer = control.NMixture

        lblStatus.Text = "Simulation Running..."
        With pbarONCOR
            .Minimum = 0
            .Maximum = nSimulations
            .Visible = True
        End With
        rtbOutput.Text = ""
        Me.Update()

        ' Header row of the tab-delimited raw file, written before any simulation runs.
        Dim strOut As String = "Run_ID" & vbTab & _
                               "100_Percent_Stock" & vbTab & _
                               "Stock_Estimate" & vbTab & _
                               "Estimate" & vbCrLf
        FileProcedures.Files_WriteToFile(strOutFile, strOut)

        Dim dtmTimeStart As Date = Now()
        Dim i, j, k, nProgressIndex As Integer
        ' This 0 is passed as the last argument of NewBaselineMixtureBootstrapped, where the
        ' realistic-fishery code passes control.NMixture. It is also reused as the threshold for
        ' "no reporting groups".
        Const NO_ELEMENT As Integer = 0
        For i = 0 To nSimulations - 1
            For j = 0 To mData.NPops - 1
                nProgressIndex += 1 'used to ensure a check that no index has been missed
                ' Consistency check: the running counter must equal i * NPops + j + 1. For
                ' example, with 5 populations, simulation 2 and population 3 it must be 14. Any
                ' mismatch raises error 9999, which ends the run.
                If i * mData.NPops + j + 1 <> nProgressIndex Then Err.Raise(9999)
                ' Populations the user left out in control.UsePop are skipped entirely and produce
                ' no rows.
                If UsePop(j) = True Then '------------------------------------------------------- IF USE THIS POPULATION
                    ' A fresh, zeroed array is built for each population. Only entry j is set, to
                    ' the mixture size nMix, so population j is the single nonzero source handed
                    ' to the bootstrap.
                    Dim FisheryProportions(mData.NPops - 1) As Double
                    FisheryProportions(j) = nMix
                    Dim bData As CBaselineMixture
                    Dim mixtureEstimates() As Double
                    Dim GroupEstimates() As Double
                    ' SampleSizesSameAsBaseline picks the tag pair. When it is true, 'ANDERSON' is
                    ' used for both the bootstrap and EM; when false, 'RV' is used for the
                    ' bootstrap and 'RM' for EM. The two tests are exclusive, so exactly one
                    ' branch sets bData and mixtureEstimates.
                    If control.SampleSizesSameAsBaseline = True Then
                        bData = mData.NewBaselineMixtureBootstrapped("ANDERSON", FisheryProportions, control.SampleSizesControl, NO_ELEMENT)
                        mixtureEstimates = bData.MixtureEstimates_EM("ANDERSON")
                    End If
                    If control.SampleSizesSameAsBaseline = False Then
                        bData = mData.NewBaselineMixtureBootstrapped("RV", FisheryProportions, control.SampleSizesControl, NO_ELEMENT)
                        mixtureEstimates = bData.MixtureEstimates_EM("RM")
                    End If
                    ' Group sums exist only when reporting groups are loaded; the group loops
                    ' below test the same condition before reading GroupEstimates.
                    If mData.NGroups > NO_ELEMENT Then GroupEstimates = bData.SumOverGroups(mixtureEstimates)

                    For k = j To j 'k must equal j in the following line
                        If k <> j Then Err.Raise(9999)
                        ' Row layout: the population index j, the population ID twice (once as the
                        ' simulated 100 percent stock, once as the stock estimated), then the
                        ' estimate to eight decimals.
                        strOut = j & vbTab
                        strOut = strOut & mData.PopIDs(j) & vbTab
                        strOut = strOut & mData.PopIDs(k) & vbTab
                        strOut = strOut & Format(mixtureEstimates(k), "0.00000000") & vbCrLf
                        FileProcedures.Files_WriteToFile(strOutFile, strOut)

                        'ensure that the first element written is the index j
                        Dim strTestK_PopKey As String = strOut
                        Dim strFirstElement As String
                        ' Strings_GetNextString copies the text before the first tab into
                        ' strFirstElement. CInt then throws if that text is not a number, and a
                        ' different number raises 9999.
                        kalinowski_library.Strings.Strings_GetNextString(strTestK_PopKey, strFirstElement, "TAB", "", "", "", "", "")
                        If CInt(strFirstElement) <> j Then
                            Err.Raise(9999)
                        End If
                    Next
                    If mData.NGroups = -1 Then
                        For k = 0 To mData.NGroups - 1
                            strOut = dtmTimeNow & vbTab
                            strOut = strOut & mData.PopIDs(j) & vbTab
                            strOut = strOut & mData.GroupIDs(k) & vbTab
                            strOut = strOut & GroupEstimates(k) & vbCrLf
                            Try
                                FileProcedures.Files_WriteToFile(strOutFile, strOut)
                            Catch
                                MessageBox.Show("Error while writing to file. Unable to complete simulation.", _
                                                "ONCOR", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
                                Exit Sub
                            End Try
                        Next
                    End If
                    ' Writes one row per reporting group k: the group that contains population j,
                    ' group k, and the summed estimate for k. Unlike the population rows, the
                    ' first column here is the run's start stamp rather than the index j.
                    If mData.NGroups > NO_ELEMENT Then
                        For k = 0 To mData.NGroups - 1
                            Dim iRU As Integer = mData.GroupIndexOfPops(j)
                            strOut = dtmTimeNow & vbTab
                            strOut = strOut & mData.GroupIDs(iRU) & vbTab
                            strOut = strOut & mData.GroupIDs(k) & vbTab
                            strOut = strOut & Format(GroupEstimates(k), "0.00000000") & vbCrLf
                            ' A write failure shows a message and leaves through Exit Sub,
                            ' abandoning the whole simulation, so the completion message below is
                            ' never shown.
                            Try
                                FileProcedures.Files_WriteToFile(strOutFile, strOut)
                            Catch
                                MessageBox.Show("Error while writing to file. Unable to complete simulation.", _
                                                "ONCOR", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Error)
                                Exit Sub
                            End Try
                        Next
                    End If
                End If
            Next
            ' Updated once per outer simulation, after every used population of that simulation
            ' has been run.
            pbarONCOR.Value = i
            Me.Update()
        Next
        Dim dtmTimeEnd As Date = Now()
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"
        MessageBox.Show("Simulation complete." & vbCrLf & _
                                "Run time: " & RunTimeToString(dtmTimeStart, dtmTimeEnd) & vbCrLf & vbCrLf & _
                                "Results written to: " & strOutFile, _
                                "ONCOR", _
                                 MessageBoxButtons.OK, _
                                 MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Formats the time between two dates, starting at the largest unit that is nonzero and listing
    ''' every smaller unit after it. For 1 hour 2 minutes 3 seconds it gives '1 hours, 2 minutes, 3
    ''' seconds'; for 45 seconds it gives '45 seconds'. Spans under one second fall through to
    ''' TotalSeconds, so a quarter second prints as '0.25 seconds'.
    ''' </summary>
    Function RunTimeToString(ByVal TimeStart As Date, ByVal TimeEnd As Date) As String
        ' Starts as Nothing. Concatenating Nothing with & acts as the empty string, so the later
        ' branches can append to it without initialising it.
        Dim sRunTime As String
        Dim ts As System.TimeSpan = TimeEnd - TimeStart
        ' Only whole days are counted here; hours, minutes and seconds are the remaining
        ' components of the TimeSpan, not totals.
        If ts.Days > 0 Then
            sRunTime = ts.Days & " days,"
            sRunTime = sRunTime & ts.Hours & " hours, "
            sRunTime = sRunTime & ts.Minutes & " minutes, "
            sRunTime = sRunTime & ts.Seconds & " seconds"
            Return sRunTime
        End If
        If ts.Hours > 0 Then
            sRunTime = sRunTime & ts.Hours & " hours, "
            sRunTime = sRunTime & ts.Minutes & " minutes, "
            sRunTime = sRunTime & ts.Seconds & " seconds"
            Return sRunTime
        End If
        If ts.Minutes > 0 Then
            sRunTime = sRunTime & ts.Minutes & " minutes, "
            sRunTime = sRunTime & ts.Seconds & " seconds"
            Return sRunTime
        End If
        If ts.Seconds > 0 Then
            sRunTime = sRunTime & ts.Seconds & " seconds"
            Return sRunTime
        End If
        ' Reached only when days, hours, minutes and whole seconds are all zero or below, that is,
        ' under one second elapsed or the span is negative.
        Return ts.TotalSeconds & " seconds"
    End Function
    ''' <summary>
    ''' 100 percent simulations with summary output. For each used population j, it runs
    ''' control.NSimulations bootstrap-and-estimate rounds in which j makes up the whole fishery,
    ''' keeping the estimate for j and for j's reporting group. It then reports the mean, the
    ''' standard deviation and a percentile interval taken from the sorted draws. Each population's
    ''' row is shown as soon as it finishes; the complete text goes to control.strOutFile only at
    ''' the end.
    ''' </summary>
    Private Sub OneHundredPercentSimulations_OutputSummaryStatistics(ByRef control As CGSISimulationControl)
        Dim sngLowerAsDouble, sngMeanAsDouble As Double
        Dim mixtureEstimate() As Double

        Dim usePop() As Boolean = control.UsePop
        Dim sb As New StringBuilder
        Dim strOutput As String

        Dim nNumPops2Use As Integer
        Dim i, j As Integer
        ' Counts the populations in use so that the progress bar's maximum matches the number of
        ' inner rounds actually run.
        For j = 0 To mData.NPops - 1
            If usePop(j) = True Then nNumPops2Use += 1
        Next

        Dim nCountResultsToOutput As Integer = control.NSimulations
        Dim strOutFile As String = control.strOutFile
        Dim nMix As Integer = control.NMixture

        'results file
        Dim strDivider As String = New String("-"c, mData.MaxLengthPopRUID + 4 + 30)
        ' The divider built just above is MaxLengthPopRUID + 34 characters wide; the group columns
        ' add another 34 dashes so the rule spans them too.
        If mData.NGroups > 0 Then
            For i = 1 To 34
                strDivider = strDivider & "-"
            Next
        End If

        ' The header comes from the control and is followed by two column-title lines. Their group
        ' half appears only when NGroups > 0, and each line ends with one vbCrLf whichever branch
        ' runs.
        Dim strHeader As String = control.SimulationHeader("100% Simulations", False)
        strHeader = strHeader & vbCrLf & vbCrLf
        strHeader = strHeader & " ".PadRight(mData.MaxLengthPopRUID) & vbTab & Space(4) & "POPULATION ESTIMATES"
        If mData.NGroups = 0 Then
            strHeader = strHeader & vbCrLf
        End If
        If mData.NGroups > 0 Then
            strHeader = strHeader & vbTab & vbTab & "  REPORTING GROUP ESTIMATES" & vbCrLf
        End If
        strHeader = strHeader & vbCrLf
        strHeader = strHeader & " ".PadRight(mData.MaxLengthPopRUID) & vbTab & _
                                    "AVG" & vbTab & _
                                    "ST DEV" & vbTab & _
                                    "(95 PERCENT INT)"
        If mData.NGroups = 0 Then
            strHeader = strHeader & vbCrLf
        End If
        If mData.NGroups > 0 Then
            strHeader = strHeader & vbTab & _
                        "AVG" & vbTab & _
                        "ST DEV" & vbTab & _
                        "(95 PERCENT INT)" & vbCrLf
        End If
        strHeader = strHeader & strDivider & vbCrLf

        sb.Append(strHeader)
        rtbOutput.Text = sb.ToString

        Me.Cursor = Cursors.WaitCursor
        lblStatus.Text = "Simulation Running..."

        ' The bar counts every inner round: with 500 simulations and 4 used populations it runs
        ' from 1 to 2000, advanced by Increment(1).
        With pbarONCOR
            .Minimum = 1
            .Value = 1
            .Maximum = nCountResultsToOutput * nNumPops2Use
            .Visible = True
        End With
        tabOutput.Show()
        tabsData.SelectedTab = tabOutput
        Me.Update()
        Dim dtmTimeStart As Date = Now()
        For j = 0 To mData.NPops - 1
            If usePop(j) = True Then
                ' Per-population buffers sized to the number of simulations. iMeans collects the
                ' draws of the estimate for j, and iMeansRU the summed estimate for j's group.
                Dim iMeans(nCountResultsToOutput - 1) As Double
                Dim iMeansRU(nCountResultsToOutput - 1) As Double
                Dim iRU As Integer
                ' iRU stays 0 when there are no groups; it is only read inside the NGroups > 0
                ' branches.
                If mData.NGroups > 0 Then
                    iRU = mData.GroupIndexOfPops(j)
                End If
                For i = 0 To nCountResultsToOutput - 1
                    ' Rebuilt every round so all other populations stay 0; the bootstrapped
                    ' fishery consists of population j alone, at size nMix.
                    Dim FisheryProportions(mData.NPops - 1) As Double
                    FisheryProportions(j) = nMix
                    Dim bData As CBaselineMixture
                    ' Same tag rule as the raw-data version: 'ANDERSON' with 'ANDERSON', otherwise
                    ' an 'RV' bootstrap with 'RM' EM. The paired tests are exclusive, so bData and
                    ' mixtureEstimate are set in every round.
                    If control.SampleSizesSameAsBaseline = True Then
                        bData = mData.NewBaselineMixtureBootstrapped("ANDERSON", FisheryProportions, control.SampleSizesControl, 0)
                    End If
                    If control.SampleSizesSameAsBaseline = False Then
                        bData = mData.NewBaselineMixtureBootstrapped("RV", FisheryProportions, control.SampleSizesControl, 0)
                    End If
                    If control.SampleSizesSameAsBaseline = True Then mixtureEstimate = bData.MixtureEstimates_EM("ANDERSON")
                    If control.SampleSizesSameAsBaseline = False Then mixtureEstimate = bData.MixtureEstimates_EM("RM")
                    ' Only the estimate for the true source population is kept; the estimates for
                    ' all other populations are discarded.
                    iMeans(i) = mixtureEstimate(j)
                    If mData.NGroups > 0 Then
                        Dim GroupEstimate() As Double = bData.SumOverGroups(mixtureEstimate)
                        iMeansRU(i) = GroupEstimate(iRU)
                    End If

                    pbarONCOR.Increment(1)
                    Me.Update()
                Next i

                ' Sorting lets the interval ends be read by position; the mean and the standard
                ' deviation, which is the square root of the library Variance, do not depend on
                ' order.
                Array.Sort(iMeans)
                sngMeanAsDouble = MeanArithmetic(iMeans)
                Dim sngStDevAsDouble As Double = System.Math.Sqrt(Variance(iMeans, True))
                ' The interval is picked from the sorted draws, and the Double index is rounded to
                ' an Integer. With 1000 simulations these are entries 25 and 974. sngLowerAsDouble
                ' holds the 2.5% end.
                sngLowerAsDouble = iMeans(nCountResultsToOutput * 0.025)
                Dim sngUpperAsDouble As Double = iMeans(nCountResultsToOutput * 0.975 - 1)

                Dim sngMeanRUasDouble As Double
                Dim sngLowerRUasDouble As Double
                Dim sngUpperRUasDouble As Double
                Dim sngStDevRUasDouble As Double
                ' Group statistics repeat the same steps on the group draws: sort, mean, standard
                ' deviation, then percentile ends.
                If mData.NGroups > 0 Then
                    Array.Sort(iMeansRU)
                    sngMeanRUasDouble = MeanArithmetic(iMeansRU)
                    sngStDevRUasDouble = System.Math.Sqrt(Variance(iMeansRU, True))
                    sngLowerRUasDouble = (iMeansRU(nCountResultsToOutput * 0.025))
                    sngUpperRUasDouble = (iMeansRU(nCountResultsToOutput * 0.975 - 1))
                End If

                ' The population ID is padded to the longest ID so that the tab-separated columns
                ' line up in the text box.
                strOutput = mData.PopIDs(j).PadRight(mData.MaxLengthPopRUID) & vbTab
                strOutput = strOutput & Format(sngMeanAsDouble, "0.0000") & vbTab
                strOutput = strOutput & Format(sngStDevAsDouble, "0.0000") & vbTab
                strOutput = strOutput & "(" & Format(sngLowerAsDouble, "0.0000") & ", " & Format(sngUpperAsDouble, "0.0000") & ")"
                If mData.NGroups = 0 Then
                    strOutput = strOutput & vbCrLf
                End If
                If mData.NGroups > 0 Then
                    strOutput = strOutput & vbTab
                    strOutput = strOutput & Format(sngMeanRUasDouble, "0.0000") & vbTab
                    strOutput = strOutput & Format(sngStDevRUasDouble, "0.0000") & vbTab
                    strOutput = strOutput & "(" & Format(sngLowerRUasDouble, "0.0000") & ", " & Format(sngUpperRUasDouble, "0.0000") & ")" & vbCrLf
                End If

                ' Results appear as each population finishes, because the whole builder is copied
                ' back into the text box every time.
                sb.Append(strOutput)
                rtbOutput.Text = sb.ToString
                Me.Update()
            End If
        Next j
        Dim dtmTimeEnd As Date = Now()
        ' The run duration covers only the simulation loop, timed from dtmTimeStart, which is set
        ' after the header was drawn.
        sb.Append(strDivider & vbCrLf & vbCrLf)
        sb.Append("Run duration: " & RunTimeToString(dtmTimeStart, dtmTimeEnd))
        rtbOutput.Text = sb.ToString
        Me.Update()
        Me.Cursor = Cursors.Default
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"

        ' The file receives exactly the text shown on screen, written once at the end.
        FileProcedures.Files_WriteToFile(strOutFile, sb.ToString)

        MessageBox.Show("Simulation complete." & vbCrLf & vbCrLf & "Results written to " & strOutFile, _
                "ONCOR", MessageBoxButtons.OK, _
                MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Loads a reporting-groups file into mData, opening a baseline first when none is loaded. The
    ''' groups tab is shown only if the read produced at least one group.
    ''' </summary>
    Private Sub OpenGroupsFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenGroupsFileToolStripMenuItem.Click
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If
        Dim strFileToOpen As String
        ' The chosen name goes straight to ReadGroups; a False result ends the handler without
        ' touching the groups tab.
        strFileToOpen = FileProcedures.Files_GetFileNameToOpen("Reporting Groups | *.txt", "Select the file containing REPORTING GROUPS")
        Me.Refresh()
        If mData.ReadGroups(strFileToOpen) = False Then Exit Sub
        If mData.NGroups > 0 Then
            Me.rtbReportingGroups.Text = mData.GroupsToString
            tabRG.Show()
            tabsData.SelectedTab = tabRG
        End If
    End Sub
    ''' <summary>
    ''' Timing utility: fills an array of 10,000,000 random Doubles (about 80 MB) and reports how
    ''' long Array.Sort takes. Filling the array happens outside the timed span.
    ''' </summary>
    Private Sub SortSpeedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim nElements As Integer = 10000000
        Dim dtm1, dtm2 As Date
        Dim sngArray(nElements - 1) As Double
        For i = 0 To nElements - 1
            sngArray(i) = RandomNumbers.RandomDouble()
        Next
        dtm1 = Now
        Array.Sort(sngArray)
        dtm2 = Now
        MsgBox(RunTimeToString(dtm1, dtm2))
    End Sub

    ''' <summary>
    ''' Copies the selection of whichever rich text box has focus. The four tests are independent,
    ''' and when none of these boxes is the active control, nothing is copied.
    ''' </summary>
    Private Sub CopySelectedTextToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopySelectedTextToClipboardToolStripMenuItem.Click
        If Object.ReferenceEquals(Me.ActiveControl, rtbReportingGroups) = True Then
            Clipboard.SetDataObject(rtbReportingGroups.SelectedText)
        End If
        If Object.ReferenceEquals(Me.ActiveControl, rtbOutput) = True Then
            Clipboard.SetDataObject(rtbOutput.SelectedText)
        End If
        If Object.ReferenceEquals(Me.ActiveControl, rtbBaseline) = True Then
            Clipboard.SetDataObject(rtbBaseline.SelectedText)
        End If
        If Object.ReferenceEquals(Me.ActiveControl, rtbMixture) = True Then
            Clipboard.SetDataObject(rtbMixture.SelectedText)
        End If
    End Sub

    ''' <summary>
    ''' A single EM estimate of the loaded mixture, with no bootstrapping. It first ensures a
    ''' baseline and a mixture are present (NMixture = 0 means no mixture yet) and asks for an
    ''' output file. It then lists each population's estimated proportion and, when reporting groups
    ''' exist, the group sums.
    ''' </summary>
    Private Sub OutputMixtureProportionsOnlyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputMixtureProportionsOnlyToolStripMenuItem.Click
        Dim sb As New StringBuilder
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If
        If mData.NMixture = 0 Then
            If OpenMixtureFile() = False Then Exit Sub
        End If
        Dim strSaveAs As String
        strSaveAs = FileProcedures.Files_GetFileNameToSaveAs("Text file | .txt", "Save RESULTS as...")
        Me.Refresh()
        ' An empty name means the save dialog was cancelled; nothing has been computed yet at this
        ' point.
        If strSaveAs = "" Then Exit Sub
        sb.Append("ONCOR Output" & vbCrLf & Now() & vbCrLf)
        sb.AppendLine()
        sb.Append("Baseline ID      " & mData.ID & vbCrLf)
        sb.Append("Baseline file    " & mData.FileName & vbCrLf)
        sb.Append("Mixture ID       " & mData.MixtureID & vbCrLf)
        sb.Append("Mixture file     " & mData.MixtureFile & vbCrLf)
        sb.Append("NMixture         " & mData.NMixture & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()
        Me.rtbOutput.Text = sb.ToString
        Me.Refresh()
        lblStatus.Text = "Estimating"
        ' dtm1 and dtm2 bracket only the EM step and the group summing, so the reported run time
        ' excludes the dialogs and the text building.
        Dim dtm1 As Date = Now()
        Dim mixtureEstimate() As Double = mData.MixtureEstimates_EM("RM")
        Dim RGEstimate() As Double
        If mData.NGroups > 0 Then RGEstimate = mData.SumOverGroups(mixtureEstimate)
        Dim dtm2 As Date = Now()
        sb.Append("POPULATION ESTIMATES" & vbCrLf)
        Dim i As Integer
        For i = 0 To mData.NPops - 1
            sb.Append(mData.PopIDs(i).PadRight(mData.MaxLengthPopRUID) & vbTab)
            ' Values that round to either end print as a bare 0 or 1. For example, 0.00004 formats
            ' to '0.0000' and prints '0'; 0.99996 formats to '1.0000' and prints '1'; and 0.25
            ' prints '0.2500'. The three tests are exclusive, so each row gets exactly one value.
            If Format(mixtureEstimate(i), "0.0000") = "0.0000" Then
                sb.Append("0")
            End If
            If Format(mixtureEstimate(i), "0.0000") = "1.0000" Then
                sb.Append("1")
            End If
            If Format(mixtureEstimate(i), "0.0000") <> "0.0000" And Format(mixtureEstimate(i), "0.0000") <> "1.0000" Then
                sb.Append(Format(mixtureEstimate(i), "0.0000"))
            End If
            sb.AppendLine()
        Next
        If mData.NGroups > 0 Then
            sb.AppendLine()
            sb.AppendLine()
            sb.Append("REPORTING GROUP ESTIMATES" & vbCrLf)
            Dim j As Integer
            For j = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(j).PadRight(mData.MaxLengthPopRUID) & vbTab)
                ' Same 0/1 shortening, applied to the group sums.
                If Format(RGEstimate(j), "0.0000") = "0.0000" Then
                    sb.Append("0")
                End If
                If Format(RGEstimate(j), "0.0000") = "1.0000" Then
                    sb.Append("1")
                End If
                If Format(RGEstimate(j), "0.0000") <> "0.0000" And Format(RGEstimate(j), "0.0000") <> "1.0000" Then
                    sb.Append(Format(RGEstimate(j), "0.0000"))
                End If
                sb.AppendLine()
            Next
        End If
        ' Two blank lines precede the report in the file; the screen copy below has none.
        FileProcedures.Files_WriteToFile(strSaveAs, vbCrLf & vbCrLf & sb.ToString)
        ' The output tab is added back to the tab control if it is missing, before it is selected.
        If tabsData.Contains(tabOutput) = False Then tabsData.TabPages.Add(tabOutput)
        tabsData.SelectedTab = tabOutput
        Me.rtbOutput.Text = sb.ToString
        lblStatus.Text = "Ready"
        MessageBox.Show("Estimation complete." & vbCrLf & _
                        "Run time: " & RunTimeToString(dtm1, dtm2) & vbCrLf & vbCrLf & _
                        "Results written to: " & strSaveAs, _
                        "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Bootstrap confidence intervals for the loaded mixture. A point estimate comes from EM on
    ''' mData. Then, nBootstraps times, a resampled copy from BootstrappedBaselineMixture_ForCIs is
    ''' re-estimated. For each population and group, the 2.5 and 97.5 percentile ends of the sorted
    ''' bootstrap estimates form the interval. sb holds the interim point-estimate report, and
    ''' sb_WriteToScreen the final report with intervals.
    ''' </summary>
    Private Sub MixtureCIs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuMixtureAnalysis_Bootstrap.Click
        Dim sb As New StringBuilder
        Dim sb_WriteToScreen As New StringBuilder

        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If
        If mData.NMixture = 0 Then
            If OpenMixtureFile() = False Then Exit Sub
        End If

        Dim nBootstraps As Integer
        Try
            ' InputBox returns a string that is converted to Integer on assignment. A non-numeric
            ' or empty reply, including Cancel, throws and lands in the Catch; zero or negative
            ' counts are refused.
            nBootstraps = InputBox("How many bootstraps do you want to perform?")
            If nBootstraps < 1 Then
                MsgBox("You have asked for " & nBootstraps & " bootstraps. This is too few.")
                Exit Sub
            End If
        Catch
            MessageBox.Show("That is not a valid number.", "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


        Dim strSaveAs As String
        strSaveAs = FileProcedures.Files_GetFileNameToSaveAs("Text file | .txt", "Save RESULTS as...")
        Me.Refresh()
        If strSaveAs = "" Then Exit Sub
        sb.Append("ONCOR Output" & vbCrLf & Now() & vbCrLf)
        sb.AppendLine()
        sb.Append("Baseline ID      " & mData.ID & vbCrLf)
        sb.Append("Baseline file    " & mData.FileName & vbCrLf)
        sb.Append("Mixture ID       " & mData.MixtureID & vbCrLf)
        sb.Append("Mixture file     " & mData.MixtureFile & vbCrLf)
        sb.Append("NMixture         " & mData.NMixture & vbCrLf)
        sb.Append("NBootstraps     " & nBootstraps & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()
        ' sb_WriteToScreen copies the header now, before the point estimates are appended to sb,
        ' so the final report holds the header once, followed by the interval tables.
        sb_WriteToScreen.Append(sb.ToString)
        rtbOutput.Text = sb.ToString
        tabsData.SelectedTab = tabOutput
        Me.Refresh()
        lblStatus.Text = "Estimating"
        ' The point estimate on the real data is kept for the final table; the bootstrap only
        ' supplies the interval ends.
        Dim MixtureEstimate() As Double = mData.MixtureEstimates_EM("RM")
        Dim GroupEstimate() As Double
        If mData.NGroups > 0 Then GroupEstimate = mData.SumOverGroups(MixtureEstimate)
        sb.Append("POPULATION ESTIMATES" & vbCrLf)
        Dim i, j As Integer
        For i = 0 To mData.NPops - 1
            sb.Append(mData.PopIDs(i).PadRight(mData.MaxLengthPopRUID) & vbTab)
            ' '0.####' prints up to four decimals and drops trailing zeros: 0.25 shows as 0.25,
            ' 0.1 as 0.1 and 0 as 0.
            sb.Append(Format(MixtureEstimate(i), "0.####"))
            sb.AppendLine()
        Next
        If mData.NGroups > 0 Then
            sb.AppendLine()
            sb.AppendLine()
            sb.Append("REPORTING GROUP ESTIMATES" & vbCrLf)
            For j = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(j).PadRight(mData.MaxLengthPopRUID) & vbTab)
                sb.Append(Format(GroupEstimate(j), "0.####"))
                sb.AppendLine()
            Next
        End If
        rtbOutput.Text = sb.ToString
        Me.Refresh()
        lblStatus.Text = "Bootstrapping..."
        With pbarONCOR
            .Minimum = 1
            .Value = 1
            .Maximum = nBootstraps
            .Visible = True
        End With
        Dim dtTimeStart As Date = Now()
        ' Rows are populations and columns are bootstrap replicates, so each population's draws
        ' can later be copied out row by row for sorting.
        Dim BootstrapMixtureEstimates(,) As Double = New Double(mData.NPops - 1, nBootstraps - 1) {}
        Dim BootstrapRUEstimates(,) As Double
        If mData.NGroups > 0 Then
            BootstrapRUEstimates = New Double(mData.NGroups - 1, nBootstraps - 1) {}
        End If
        For i = 0 To nBootstraps - 1
            ' Each replicate is a fresh resample of mData, and its estimate vector fills column i.
            Dim bData As CBaselineMixture = mData.BootstrappedBaselineMixture_ForCIs
            Dim Estimates() As Double = bData.MixtureEstimates_EM("RM")
            For j = 0 To mData.NPops - 1
                BootstrapMixtureEstimates(j, i) = Estimates(j)
            Next
            If mData.NGroups > 0 Then
                Dim GroupSums() As Double
                ' Group sums of the same replicate fill column i of BootstrapRUEstimates.
                GroupSums = mData.SumOverGroups(Estimates)
                Dim k As Integer
                For k = 0 To mData.NGroups - 1
                    BootstrapRUEstimates(k, i) = GroupSums(k)
                Next
            End If
            pbarONCOR.Value = i + 1
            Me.Refresh()
        Next
        Dim Lower95(mData.NPops - 1) As Double
        Dim Upper95(mData.NPops - 1) As Double

        ' For each population, its row is copied, sorted in ascending order and its ends read by
        ' position. Double indexes are rounded when converted to Integer: 200 bootstraps give
        ' positions 5 and 194; 10 give 0 and 9 (9.75 - 1 = 8.75 rounds up); a single bootstrap
        ' gives 0 for both ends.
        For i = 0 To mData.NPops - 1
            Dim sorter(nBootstraps - 1) As Double
            For j = 0 To nBootstraps - 1
                sorter(j) = BootstrapMixtureEstimates(i, j)
            Next
            Array.Sort(sorter)
            Lower95(i) = sorter(0.025 * nBootstraps)
            Upper95(i) = sorter(0.975 * nBootstraps - 1)
        Next

        Dim LowerRU95(), UpperRU95() As Double
        If mData.NGroups > 0 Then
            UpperRU95 = New Double(mData.NGroups - 1) {}
            LowerRU95 = New Double(mData.NGroups - 1) {}
            ' Same percentile step for the reporting groups; the group arrays exist only when
            ' NGroups > 0.
            For i = 0 To mData.NGroups - 1
                Dim sorter(nBootstraps - 1) As Double
                For j = 0 To nBootstraps - 1
                    sorter(j) = BootstrapRUEstimates(i, j)
                Next
                Array.Sort(sorter)
                LowerRU95(i) = sorter(0.025 * nBootstraps)
                UpperRU95(i) = sorter(0.975 * nBootstraps - 1)
            Next
        End If

        sb_WriteToScreen.Append("POPULATION ESTIMATES w/ 95% CI" & vbCrLf)
        For i = 0 To mData.NPops - 1
            sb_WriteToScreen.Append(mData.PopIDs(i).PadRight(mData.MaxLengthPopRUID) & vbTab)
            sb_WriteToScreen.Append(Format(MixtureEstimate(i), "0.####"))
            sb_WriteToScreen.Append(vbTab)
            ' Population intervals print with three decimals, while group intervals print with
            ' four.
            sb_WriteToScreen.Append("(" & Format(Lower95(i), "0.000") & ", " & Format(Upper95(i), "0.000") & ")" & vbCrLf)
        Next
        If mData.NGroups > 0 Then
            sb_WriteToScreen.AppendLine()
            sb_WriteToScreen.AppendLine()
            sb_WriteToScreen.Append("REPORTING GROUP ESTIMATES w/ 95% CI" & vbCrLf)
            For j = 0 To mData.NGroups - 1
                sb_WriteToScreen.Append(mData.GroupIDs(j).PadRight(mData.MaxLengthPopRUID) & vbTab)
                sb_WriteToScreen.Append(Format(GroupEstimate(j), "0.####"))
                sb_WriteToScreen.Append(vbTab)
                sb_WriteToScreen.Append("(" & Format(LowerRU95(j), "0.0000") & ", " & Format(UpperRU95(j), "0.0000") & ")" & vbCrLf)
            Next
        End If
        ' Only the final report with intervals is written; the interim text in sb is not saved,
        ' though its point estimates reappear beside the intervals.
        FileProcedures.Files_WriteToFile(strSaveAs, "" & vbCrLf & vbCrLf & sb_WriteToScreen.ToString)
        ' The end time is taken after the file is written, so the reported duration includes
        ' sorting and writing as well as the bootstrap loop.
        Dim dtmTimeEnd As Date = Now()
        If tabsData.Contains(tabOutput) = False Then tabsData.TabPages.Add(tabOutput)
        tabsData.SelectedTab = tabOutput
        rtbOutput.Text = sb_WriteToScreen.ToString
        MessageBox.Show("Bootstrapping complete." & vbCrLf & _
                        "Run time: " & RunTimeToString(dtTimeStart, dtmTimeEnd) & vbCrLf & vbCrLf & _
                        "Results written to: " & strSaveAs, _
                        "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"
    End Sub

    ''' <summary>
    ''' Runs 100 percent simulations. The control is created before the baseline check, so it may
    ''' have received Nothing; setting control.Baseline afterwards hands it the loaded baseline.
    ''' PrepareFor100PercentSimulation gathers the settings, and SummaryStats picks summary or raw
    ''' output, with the two tests exclusive.
    ''' </summary>
    Private Sub OneHundredPercentSimulationsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimulationsToolStripMenuItem.Click
        Dim control As New CGSISimulationControl(mData)
        If mData Is Nothing Then If OpenBaseline() = False Then Exit Sub
        control.Baseline = Me.mData
        If control.PrepareFor100PercentSimulation = False Then Exit Sub
        If control.SummaryStats = True Then OneHundredPercentSimulations_OutputSummaryStatistics(control)
        If control.SummaryStats = False Then OneHundredPercentSimulations_OutputRawData(control)
    End Sub

    ''' <summary>
    ''' Realistic fishery simulations with summary output. Each of control.NSimulations rounds
    ''' bootstraps a mixture from the control's fishery and estimates it, and the estimates are
    ''' stored per population and per group. Each series is then sorted for its mean, standard
    ''' deviation and 2.5/97.5 percentile ends, and printed beside the actual proportions. Results
    ''' are shown and written only after all rounds finish.
    ''' </summary>
    Private Sub RealisticFisherySimulations_OutputSummary(ByRef control As CGSISimulationControl)
        Dim nJ, nNumSimulations As Integer
        Dim sb As New StringBuilder
        Dim ActualProportions(mData.NPops - 1) As Double
        Dim nRU As Integer
        Dim prop2Adjust As Double
        Dim i, j As Integer 'index
        Dim dblMeanGroups(), dblStDevGroups(), dblLower95Groups(), dblUpper95Groups() As Double
        Dim MixtureEstimate() As Double
        Dim dblMean(), dblStDev(), dblLower95(), dblUpper95() As Double


        ' Proportions that sum to more than 1 are treated as counts and scaled to sum to 1, so 30,
        ' 50 and 20 become 0.3, 0.5 and 0.2; a sum of 1 or less is used unchanged. Only
        ' ActualProportions, which feeds the ACTUAL column, is scaled; the control's values are
        ' not changed here.
        For i = 0 To mData.NPops - 1
            prop2Adjust += control.FisheryProportionsControl(i)
        Next
        For i = 0 To mData.NPops - 1
            If prop2Adjust > 1 Then
                ActualProportions(i) = control.FisheryProportionsControl(i) / prop2Adjust
            Else
                ActualProportions(i) = control.FisheryProportionsControl(i)
            End If
        Next
        Dim strOutFile As String = control.strOutFile
        nNumSimulations = control.NSimulations

        'write out header and divider
        sb.Append(control.SimulationHeader("Realistic fishery simulations", False))
        sb.AppendLine()
        sb.AppendLine()
        rtbOutput.Text = sb.ToString & vbCrLf & vbCrLf & "<<< Results will be displayed when all simulations are complete >>>"
        tabsData.SelectedTab = tabOutput
        Me.Refresh()
        lblStatus.Text = "Simulation running..."
        With pbarONCOR
            .Minimum = 1
            .Value = 1
            .Maximum = nNumSimulations
            .Visible = True
        End With
        Dim strDivider As String
        ' The divider is the longest ID plus 48 dashes.
        For nJ = 1 To mData.MaxLengthPopRUID + 48
            strDivider = strDivider & "-"
        Next

        'simulation loop
        Dim dtmStartSimulations As Date = Now()
        ' Draws are stored as [population, simulation] and [group, simulation]; the group array is
        ' allocated only when groups exist.
        Dim i2DNSim_ByNPops(,), i2DNSim_ByNGroups(,) As Double
        Dim i1DNSim() As Double
        Dim iQ1, iQ3 As Integer
        ReDim i2DNSim_ByNPops(mData.NPops - 1, nNumSimulations - 1)
        If mData.NGroups > 0 Then ReDim i2DNSim_ByNGroups(mData.NGroups - 1, nNumSimulations - 1)
        For i = 0 To nNumSimulations - 1
            ' RealisticFisheryEstimate receives the control itself, so each round bootstraps from
            ' control.FisheryProportionsControl and control.NMixture rather than from
            ' ActualProportions.
            MixtureEstimate = RealisticFisheryEstimate(control)
            For j = 0 To mData.NPops - 1
                i2DNSim_ByNPops(j, i) = MixtureEstimate(j)
            Next
            If mData.NGroups > 0 Then
                Dim GroupSums() As Double
                GroupSums = mData.SumOverGroups(MixtureEstimate)
                For iQ1 = 0 To mData.NGroups - 1
                    i2DNSim_ByNGroups(iQ1, i) = GroupSums(iQ1)
                Next
            End If
            pbarONCOR.Value = i + 1
            Me.Refresh()
        Next

        ReDim dblMean(mData.NPops - 1)
        ReDim dblStDev(mData.NPops - 1)
        ReDim dblLower95(mData.NPops - 1)
        ReDim dblUpper95(mData.NPops - 1)
        ' For each population, the draws are copied into i1DNSim, which is reallocated on every
        ' pass, and then sorted. Interval positions follow the same rounding as elsewhere, so 1000
        ' simulations read entries 25 and 974.
        For i = 0 To mData.NPops - 1
            ReDim i1DNSim(nNumSimulations - 1)
            For j = 0 To nNumSimulations - 1
                i1DNSim(j) = i2DNSim_ByNPops(i, j)
            Next j
            Array.Sort(i1DNSim)
            dblMean(i) = MeanArithmetic(i1DNSim)
            dblStDev(i) = System.Math.Sqrt(Variance(i1DNSim, True))
            dblLower95(i) = i1DNSim(0.025 * nNumSimulations)
            dblUpper95(i) = i1DNSim(0.975 * nNumSimulations - 1)
        Next

        If mData.NGroups > 0 Then
            ReDim dblMeanGroups(mData.NGroups - 1)
            ReDim dblStDevGroups(mData.NGroups - 1)
            ReDim dblLower95Groups(mData.NGroups - 1)
            ReDim dblUpper95Groups(mData.NGroups - 1)
            For iQ1 = 0 To mData.NGroups - 1
                ReDim i1DNSim(nNumSimulations - 1)
                For iQ3 = 0 To nNumSimulations - 1
                    i1DNSim(iQ3) = i2DNSim_ByNGroups(iQ1, iQ3)
                Next
                Array.Sort(i1DNSim)
                dblMeanGroups(iQ1) = MeanArithmetic(i1DNSim)
                dblStDevGroups(iQ1) = System.Math.Sqrt(Variance(i1DNSim, True))
                dblLower95Groups(iQ1) = i1DNSim(0.025 * nNumSimulations)
                dblUpper95Groups(iQ1) = i1DNSim(0.975 * nNumSimulations - 1)
            Next
        End If

        ' Column titles: ESTIMATES spans the last three columns, and ACTUAL VALUE heads the first.
        sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & vbTab & vbTab & vbTab & "   ESTIMATES" & vbCrLf)
        sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & "ACTUAL" & vbCrLf)
        sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & "VALUE" & vbTab & vbTab & "AVG" & vbTab & "ST DEV" & vbTab & "(95 PERCENT INT)" & vbCrLf)
        sb.Append(strDivider & vbCrLf)
        For nJ = 0 To mData.NPops - 1
            sb.Append(mData.PopIDs(nJ).PadRight(mData.MaxLengthPopRUID) & vbTab)
            sb.Append(Format(ActualProportions(nJ), "0.0000"))
            sb.Append(vbTab)
            sb.Append(vbTab)
            sb.Append(Format(dblMean(nJ), "0.0000"))
            sb.Append(vbTab)
            sb.Append(Format(dblStDev(nJ), "0.0000"))
            sb.Append(vbTab)
            sb.Append("(" & Format(dblLower95(nJ), "0.0000") & ", " & Format(dblUpper95(nJ), "0.0000") & ")" & vbCrLf)
        Next

        ' The actual group proportions are the sums of the scaled population proportions over each
        ' group.
        Dim grp_ActualProportions() As Double
        If mData.NGroups > 0 Then
            grp_ActualProportions = mData.SumOverGroups(ActualProportions)
            sb.AppendLine()
            sb.Append("GROUPS" & vbCrLf)
            For nRU = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(nRU).PadRight(mData.MaxLengthPopRUID) & vbTab)
                sb.Append(Format(grp_ActualProportions(nRU), "0.0000") & vbTab)
                sb.Append(vbTab)
                sb.Append(Format(dblMeanGroups(nRU), "0.0000") & vbTab)
                sb.Append(Format(dblStDevGroups(nRU), "0.0000") & vbTab)
                sb.Append("(" & Format(dblLower95Groups(nRU), "0.0000") & ", " & Format(dblUpper95Groups(nRU), "0.0000") & ")" & vbCrLf)
            Next
        End If
        sb.Append(strDivider)

        'writes to file
        FileProcedures.Files_WriteToFile(strOutFile, vbCrLf & vbCrLf & sb.ToString)

        ' The end time is taken after the file is written, so the duration includes summarising
        ' and writing.
        Dim dtmTimeEnd As Date = Now()
        If tabsData.Contains(tabOutput) = False Then tabsData.TabPages.Add(tabOutput)
        tabsData.SelectedTab = tabOutput
        rtbOutput.Text = sb.ToString
        MessageBox.Show("Simulation complete." & vbCrLf & _
                        "Run time: " & RunTimeToString(dtmStartSimulations, dtmTimeEnd) & vbCrLf & vbCrLf & _
                        "Results written to: " & strOutFile, _
                        "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"
    End Sub
    ''' <summary>
    ''' One realistic fishery simulation, shared by the summary and raw outputs: a baseline and
    ''' mixture bootstrapped from the control's fishery, and the mixture's EM estimate. The bootstrap
    ''' and EM tags follow SampleSizesSameAsBaseline.
    ''' </summary>
    Private Function RealisticFisheryEstimate(ByVal control As CGSISimulationControl) As Double()
        ' Both paths pass the same proportions, sample sizes and control.NMixture, and only the
        ' tags differ, so a change to one call should be mirrored in the other.
        If control.SampleSizesSameAsBaseline = True Then
            Return mData.NewBaselineMixtureBootstrapped("ANDERSON", control.FisheryProportionsControl, control.SampleSizesControl, control.NMixture).MixtureEstimates_EM("ANDERSON")
        End If
        Return mData.NewBaselineMixtureBootstrapped("RV", control.FisheryProportionsControl, control.SampleSizesControl, control.NMixture).MixtureEstimates_EM("RM")
    End Function
    ''' <summary>
    ''' Realistic fishery simulations with raw output. After a header row, each simulation produces
    ''' one line per population (ID, parametric proportion, estimate) and one per reporting group.
    ''' Each simulation's block is passed to Files_WriteToFile as soon as it is built.
    ''' </summary>
    Public Sub RealisticFisherySimulations_OutputRawData(ByRef control As CGSISimulationControl)
        Dim igr As Integer
        Dim i, iSim As Integer 'index
        Dim mixtureEstimate(), rgEstimate() As Double
        Dim strOutFile As String = control.strOutFile
        Dim nNumSimulations As Integer = control.NSimulations
        Dim stockProportions() As Double = control.FisheryProportionsControl

        FileProcedures.Files_WriteToFile(strOutFile, "STOCK" & vbTab & "PARAMETRIC" & vbTab & "ESTIMATE" & vbCrLf)
        lblStatus.Text = "Simulation running..."
        With pbarONCOR
            .Minimum = 1
            .Value = 1
            .Maximum = nNumSimulations
            .Visible = True
        End With
        Me.Refresh()

        ' Same scaling rule as the summary version: a total above 1 marks the values as counts,
        ' which are divided by the total; a total of 1 or less is used as it stands.
        Dim Prop2Adjust As Double
        For i = 0 To mData.NPops - 1
            Prop2Adjust += stockProportions(i)
        Next
        If Prop2Adjust > 1 Then
            For i = 0 To mData.NPops - 1
                stockProportions(i) = stockProportions(i) / Prop2Adjust
            Next
        End If

        Dim timeStartSimulation As Date = Now()
        Dim Stratum_GroupsProportions() As Double
        ' The parametric group proportions are computed once from the scaled stock proportions,
        ' since they do not change between simulations.
        If mData.NGroups > 0 Then Stratum_GroupsProportions = mData.SumOverGroups(stockProportions)
        For iSim = 1 To nNumSimulations
            mixtureEstimate = RealisticFisheryEstimate(control)
            Dim data As String = ""
            For i = 0 To mData.NPops - 1
                ' The parametric value uses default number formatting, while the estimate has
                ' eight fixed decimals.
                data = data & mData.PopIDs(i) & vbTab & stockProportions(i) & vbTab & Format(mixtureEstimate(i), "0.00000000") & vbCrLf
            Next
            If mData.NGroups > 0 Then
                rgEstimate = mData.SumOverGroups(mixtureEstimate)
                For igr = 0 To mData.NGroups - 1
                    data = data & mData.GroupIDs(igr) & vbTab & Stratum_GroupsProportions(igr) & vbTab & Format(rgEstimate(igr), "0.00000000") & vbCrLf
                Next igr
            End If
            FileProcedures.Files_WriteToFile(strOutFile, data)

            pbarONCOR.Value = iSim
            Me.Refresh()
        Next
        Dim timeEndSimulation As Date = Now()
        MessageBox.Show("Simulation complete." & vbCrLf & _
                        "Run time: " & RunTimeToString(timeStartSimulation, timeEndSimulation) & vbCrLf & vbCrLf & _
                        "Results written to: " & strOutFile, _
                        "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"
    End Sub
    ''' <summary>
    ''' Loads a baseline if needed, lets the control read its realistic-fishery settings, and sends
    ''' the run to summary or raw output. A False from PrepareForRealisticFisherySimulation stops
    ''' the handler before any work is done.
    ''' </summary>
    Private Sub ControlFileSimulationsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlFileSimulationsToolStripMenuItem.Click
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If

        Dim control As New CGSISimulationControl(mData)
        If control.PrepareForRealisticFisherySimulation = False Then Exit Sub
        If control.SummaryStats = True Then
            RealisticFisherySimulations_OutputSummary(control)
        Else
            RealisticFisherySimulations_OutputRawData(control)
        End If
    End Sub

    ''' <summary>
    ''' Splits the mean squared error of the mixture estimate into fishery-sampling, genotype and
    ''' baseline parts. Each round bootstraps a fishery and adds up squared deviations from the true
    ''' proportions for three quantities: the sample's realised proportions, the 'PARAMETRIC' EM
    ''' estimate and the 'RM' EM estimate. After averaging, the baseline part is RM minus
    ''' PARAMETRIC, and the genotype part is what remains of the RM error once the fishery and
    ''' baseline parts are removed.
    ''' </summary>
    Private Sub ErrorDecompositionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ErrorDecompositionToolStripMenuItem.Click
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If
        Dim nPops As Integer = mData.NPops
        Dim nGroups As Integer = mData.NGroups
        Dim sb As New StringBuilder
        Dim iNumSim As Integer
        Dim oDialogBox As New OpenFileDialog
        Dim control As New CGSISimulationControl(mData)
        With oDialogBox
            .Title = "Please select the file that contains the parametric stock proportions for the FISHERY"
            .Filter = "Text files | *.txt"
            .ShowDialog()
        End With
        If oDialogBox.FileName = "" Then Exit Sub
        If control.ReadFISHERYFile(oDialogBox.FileName) = False Then Exit Sub
        control.SampleSizesSameAsBaseline = True
        ' Clone gives an independent Double array, so the scaling below leaves the control's
        ' proportions as they were read.
        Dim dPropFishery() As Double = CType(control.FisheryProportionsControl.Clone, Double())
        Dim dSum As Double
        Dim i As Integer
        For i = 0 To mData.NPops - 1
            dSum = dSum + dPropFishery(i)
        Next
        Dim nMix As Integer
        ' A total above 1 marks counts: the mixture size is taken from the control, and the copy
        ' is scaled to proportions. Otherwise the values are already proportions and the user is
        ' asked for a mixture size, where 0 cancels.
        If dSum > 1 Then
            nMix = control.NMixture
            For i = 0 To mData.NPops - 1
                dPropFishery(i) = dPropFishery(i) / dSum
            Next
        Else
            nMix = control.AskUserForNMixture
            If nMix = 0 Then Exit Sub
        End If

        ' Zero simulations means the prompt was cancelled; the handler returns here, before any
        ' division by iNumSim.
        iNumSim = control.AskUserForNSimulations
        If iNumSim = 0 Then Exit Sub
        lblStatus.Text = "Simulation running..."
        With pbarONCOR
            .Minimum = 1
            .Value = 1
            .Maximum = iNumSim
            .Visible = True
        End With
        Me.Refresh()
        sb.Append(control.SimulationHeader("Error Decomposition", False))
        rtbOutput.Text = sb.ToString
        tabsData.SelectedTab = tabOutput

        Dim dPopRMSE(nPops - 1), dPopRMSEb(nPops - 1), dPopRMSEf(nPops - 1), dPopRMSEg(nPops - 1), dPopRMSEp(nPops - 1) As Double
        Dim dRURMSE(), dRURMSEb(), dRURMSEf(), dRURMSEg(), dRURMSEp() As Double
        If nGroups > 0 Then
            dRURMSE = New Double(nGroups - 1) {}
            dRURMSEb = New Double(nGroups - 1) {}
            dRURMSEf = New Double(nGroups - 1) {}
            dRURMSEg = New Double(nGroups - 1) {}
            dRURMSEp = New Double(nGroups - 1) {}
        End If
        Dim j, k, iSample As Integer
        Dim sampP1(), sampPb1(), sampG1() As Double
        Dim GroupsDR() As Double
        ' The true group proportions, summed once from the scaled copy, are the targets for the
        ' group deviations.
        If nGroups > 0 Then GroupsDR = mData.SumOverGroups(dPropFishery)
        Dim RUSampP1() As Double
        Dim RUSampG1() As Double
        Dim RUSampPb1() As Double
        Dim bootBData As CBaselineMixture
        Dim dtTimeStart As Date = Now()
        For iSample = 1 To iNumSim
            ' Sample sizes come straight from mData.SampleSizes, so the baseline is resampled at
            ' its own sizes whatever the control holds.
            bootBData = mData.NewBaselineMixtureBootstrapped("RV", control.FisheryProportionsControl, mData.SampleSizes, nMix)
            sampP1 = bootBData.MixtureEstimates_EM("RM")
            sampPb1 = bootBData.MixtureEstimates_EM("PARAMETRIC")
            sampG1 = bootBData.MixtureProportionsSample
            For j = 0 To nPops - 1
                ' Three running sums per population, each measured against the true proportion:
                ' dPopRMSE from the realised sample proportions, dPopRMSEb from the PARAMETRIC
                ' estimate and dPopRMSEp from the RM estimate.
                dPopRMSE(j) = dPopRMSE(j) + (dPropFishery(j) - sampG1(j)) ^ 2
                dPopRMSEb(j) = dPopRMSEb(j) + (dPropFishery(j) - sampPb1(j)) ^ 2
                dPopRMSEp(j) = dPopRMSEp(j) + (dPropFishery(j) - sampP1(j)) ^ 2
            Next
            If nGroups > 0 Then
                RUSampG1 = mData.SumOverGroups(bootBData.MixtureProportionsSample)
                RUSampP1 = mData.SumOverGroups(sampP1) : RUSampPb1 = mData.SumOverGroups(sampPb1)
                For j = 0 To nGroups - 1
                    dRURMSE(j) = dRURMSE(j) + (GroupsDR(j) - RUSampG1(j)) ^ 2
                    dRURMSEb(j) = dRURMSEb(j) + (GroupsDR(j) - RUSampPb1(j)) ^ 2
                    dRURMSEp(j) = dRURMSEp(j) + (GroupsDR(j) - RUSampP1(j)) ^ 2
                Next
            End If
            pbarONCOR.Value = iSample
            Me.Refresh()
        Next
        ' After dividing by the number of rounds, f = p - b and g = p - sample - f, so sample + g
        ' + f = p. For example, p = 0.010, b = 0.007 and sample = 0.002 give f = 0.003 and g =
        ' 0.005, reported as Fishery 20.0%, Genotypic 50.0% and Baseline 30.0%.
        For j = 0 To nPops - 1
            dPopRMSE(j) = dPopRMSE(j) / iNumSim
            dPopRMSEb(j) = dPopRMSEb(j) / iNumSim
            dPopRMSEp(j) = dPopRMSEp(j) / iNumSim
            dPopRMSEf(j) = dPopRMSEp(j) - dPopRMSEb(j)
            dPopRMSEg(j) = dPopRMSEp(j) - dPopRMSE(j) - dPopRMSEf(j)
        Next
        ' Totals over all populations give the overall split; the b series is not totalled because
        ' it enters only through f.
        Dim dSumOverPopRMSE, dSumOverPopRMSEf, dSumOverPopRMSEp, dSumOverPopRMSEg As Double
        For j = 0 To nPops - 1
            dSumOverPopRMSE = dSumOverPopRMSE + dPopRMSE(j)
            dSumOverPopRMSEp = dSumOverPopRMSEp + dPopRMSEp(j)
            dSumOverPopRMSEf = dSumOverPopRMSEf + dPopRMSEf(j)
            dSumOverPopRMSEg = dSumOverPopRMSEg + dPopRMSEg(j)
        Next
        Dim dSumOverGroupRMSE, dSumOverGroupRMSEf, dSumOverGroupRMSEp, dSumOverGroupRMSEg As Double
        If nGroups > 0 Then
            For k = 0 To nGroups - 1
                dRURMSE(k) = dRURMSE(k) / iNumSim
                dRURMSEb(k) = dRURMSEb(k) / iNumSim
                dRURMSEp(k) = dRURMSEp(k) / iNumSim
                dRURMSEf(k) = dRURMSEp(k) - dRURMSEb(k)
                dRURMSEg(k) = dRURMSEp(k) - dRURMSE(k) - dRURMSEf(k)
                dSumOverGroupRMSE = dSumOverGroupRMSE + dRURMSE(k)
                dSumOverGroupRMSEg = dSumOverGroupRMSEg + dRURMSEg(k)
                dSumOverGroupRMSEf = dSumOverGroupRMSEf + dRURMSEf(k)
                dSumOverGroupRMSEp = dSumOverGroupRMSEp + dRURMSEp(k)
            Next k
        End If

        sb.Append("SUMMARY RESULTS FOR ALL POPULATIONS" & vbCrLf)
        ' Each share is its part's total divided by the RM total, so the three percentages sum to
        ' 100 percent, although g or f can come out negative. These are Double divisions, so a
        ' zero RM total yields NaN or Infinity rather than an exception.
        sb.Append("Fishery " & vbTab & Format(dSumOverPopRMSE / dSumOverPopRMSEp, "0.0%") & vbCrLf)
        sb.Append("Genotypic    " & vbTab & Format(dSumOverPopRMSEg / dSumOverPopRMSEp, "0.0%") & vbCrLf)
        sb.Append("Baseline" & vbTab & Format(dSumOverPopRMSEf / dSumOverPopRMSEp, "0.0%") & vbCrLf)
        sb.AppendLine()
        sb.Append("RESULTS BY POPULATION" & vbCrLf)
        sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & "FISH" & vbTab & "GENO" & vbTab & "BASE" & vbCrLf)
        For i = 0 To nPops - 1
            sb.Append(mData.PopIDs(i).PadRight(mData.MaxLengthPopRUID))
            sb.Append(vbTab)
            sb.Append(Format(dPopRMSE(i) / dPopRMSEp(i), "0.0%"))
            sb.Append(vbTab)
            sb.Append(Format(dPopRMSEg(i) / dPopRMSEp(i), "0.0%"))
            sb.Append(vbTab)
            sb.Append(Format(dPopRMSEf(i) / dPopRMSEp(i), "0.0%"))
            sb.Append(vbCrLf)
        Next i
        If nGroups > 0 Then
            sb.AppendLine()
            sb.AppendLine()
            sb.Append("RESULTS BY REPORTING GROUP" & vbCrLf)
            sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & "FISH" & vbTab & "GENO" & vbTab & "BASE" & vbCrLf)
            For i = 0 To nGroups - 1
                sb.Append(mData.GroupIDs(i).PadRight(mData.MaxLengthPopRUID))
                sb.Append(vbTab)
                sb.Append(Format(dRURMSE(i) / dRURMSEp(i), "0.0%"))
                sb.Append(vbTab)
                sb.Append(Format(dRURMSEg(i) / dRURMSEp(i), "0.0%"))
                sb.Append(vbTab)
                sb.Append(Format(dRURMSEf(i) / dRURMSEp(i), "0.0%"))
                sb.Append(vbCrLf)
            Next
        End If
        Dim dtTimeEnd As Date = Now()
        sb.AppendLine()
        sb.Append("Run time: " & RunTimeToString(dtTimeStart, dtTimeEnd))
        ' The report is shown on screen only; this handler writes no file.
        rtbOutput.Text = sb.ToString
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"
    End Sub

    ''' <summary>
    ''' Assignment test simulation. Each round bootstraps a fishery and a mixture, estimates
    ''' proportions with EM, and assigns every mixture individual to its most likely population. It
    ''' then tallies actual against estimated origins at population and group level, and the counts
    ''' become row proportions after the loop. A short percent-correct summary goes to the screen,
    ''' while the full tables, including raw counts, go to simControl.strOutFile.
    ''' </summary>
    Private Sub AssignmentTestSimulation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AssignmentTestSimulation.Click
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If

        Dim sbTotals As New StringBuilder
        Dim sb As New StringBuilder
        Dim sbOut As New StringBuilder
        Dim simControl As CGSISimulationControl
        Dim iGFrom, iGTo, i As Integer
        Dim mixtureEstimate() As Double
        Dim nPops As Integer = mData.NPops
        ' The group-sized arrays use NGroups - 1 as upper bound. With no groups that is -1, which
        ' VB accepts as an empty array, so the group loops simply do nothing.
        Dim ruTotsFromG(mData.NGroups - 1), popTotsToP(nPops - 1), ruTotsToG(mData.NGroups - 1) As Integer
        Dim iPFrom, iPTo As Integer
        Dim actualIndFroms(), estimatedIndTos() As Integer
        Dim value As Double
        Dim popAssignedTo_P(nPops - 1, nPops - 1) As Double
        ' This array and ruAssignedTo_G are declared As Object, so += and / on them are
        ' late-bound; CDbl turns them back into numbers when they are printed.
        Dim popAssignedTo_G(nPops - 1, mData.NGroups - 1) As Object
        Dim ruAssignedTo_G(mData.NGroups - 1, mData.NGroups - 1) As Object
        Dim popCameFrom_P(nPops - 1, nPops - 1) As Double
        Dim ruCameFrom_P(mData.NGroups - 1, nPops - 1) As Double
        Dim ruCameFrom_G(mData.NGroups - 1, mData.NGroups - 1) As Double
        simControl = New CGSISimulationControl(mData)
        Dim popTotsFromP(mData.NPops - 1) As Integer
        If simControl.PrepareForAssignmentTestSimulation = False Then Exit Sub
        With Me
            .lblStatus.Text = "Assignment Simulation"
            .pbarONCOR.Minimum = 1
            .pbarONCOR.Maximum = simControl.NSimulations
            .pbarONCOR.Visible = True
            .Update()
        End With
        Dim dtmTimeStart As Date = Now()
        Dim iRun As Integer
        For iRun = 1 To simControl.NSimulations
            Dim bsDataG As CBaselineMixture
            If simControl.SampleSizesSameAsBaseline Then
                bsDataG = mData.NewBaselineMixtureBootstrapped("ANDERSON", simControl.FisheryProportionsControl, simControl.SampleSizesControl, simControl.NMixture)
                mixtureEstimate = bsDataG.MixtureEstimates_EM("ANDERSON")
                ' OriginsEstimate_BestEstimates receives estimatedIndTos and the same tag as the
                ' EM call; afterwards the array is read as one estimated population index per
                ' mixture individual.
                bsDataG.OriginsEstimate_BestEstimates(estimatedIndTos, mixtureEstimate, "ANDERSON")
            Else
                bsDataG = mData.NewBaselineMixtureBootstrapped("RV", simControl.FisheryProportionsControl, simControl.SampleSizesControl, simControl.NMixture)
                mixtureEstimate = bsDataG.MixtureEstimates_EM("RM")
                bsDataG.OriginsEstimate_BestEstimates(estimatedIndTos, mixtureEstimate, "RM")
            End If
            ' Index i of actualIndFroms and estimatedIndTos is read as the same individual,
            ' pairing its true origin with its estimated origin.
            actualIndFroms = bsDataG.IndOrigins
            For i = 0 To bsDataG.NMixture - 1
                iPFrom = actualIndFroms(i)
                iPTo = estimatedIndTos(i)
                'increment population level counters
                popTotsFromP(iPFrom) += 1
                popTotsToP(iPTo) += 1
                ' popAssignedTo_P is indexed [actual, estimated] and popCameFrom_P [estimated,
                ' actual], so one count fills both orientations.
                popAssignedTo_P(iPFrom, iPTo) += 1
                popCameFrom_P(iPTo, iPFrom) += 1
                If mData.NGroups > 0 Then
                    ' Population indexes are mapped to their groups, and each group counter
                    ' mirrors the population counter with the same orientation.
                    iGFrom = mData.GroupIndexOfPops(iPFrom)      'group of the actual population
                    iGTo = mData.GroupIndexOfPops(iPTo)          'group of the estimated population
                    'increment group counters
                    ruTotsFromG(iGFrom) += 1
                    ruTotsToG(iGTo) += 1
                    popAssignedTo_G(iPFrom, iGTo) += 1
                    ruCameFrom_P(iGTo, iPFrom) += 1
                    ruAssignedTo_G(iGFrom, iGTo) += 1
                    ruCameFrom_G(iGTo, iGFrom) += 1
                End If
            Next
            pbarONCOR.Value = iRun
            Me.Update()
        Next

        ' The raw count table is built here, before the normalising loops below overwrite
        ' popAssignedTo_P with proportions; built any later, it would print fractions instead of
        ' counts.
        sbOut.Append(vbTab & vbTab)
        For iPTo = 0 To nPops - 1
            sbOut.Append(mData.PopIDs(iPTo))
            If iPTo < nPops - 1 Then sbOut.Append(vbTab) Else sbOut.AppendLine()
        Next
        For iPFrom = 0 To nPops - 1
            sbOut.Append(vbTab & mData.PopIDs(iPFrom) & vbTab)
            For iPTo = 0 To nPops - 1
                sbOut.Append(popAssignedTo_P(iPFrom, iPTo))
                If iPTo < nPops - 1 Then sbOut.Append(vbTab) Else sbOut.AppendLine()
            Next
        Next
        ' Row proportions: if 40 individuals came from a population and 30 of them were assigned
        ' back to it, that cell becomes 0.75. Rows with no individuals stay at zero rather than
        ' being divided by zero.
        For iPFrom = 0 To nPops - 1
            If popTotsFromP(iPFrom) <> 0 Then
                For iPTo = 0 To nPops - 1
                    popAssignedTo_P(iPFrom, iPTo) = popAssignedTo_P(iPFrom, iPTo) / popTotsFromP(iPFrom)
                Next
                For iGTo = 0 To mData.NGroups - 1
                    popAssignedTo_G(iPFrom, iGTo) = popAssignedTo_G(iPFrom, iGTo) / popTotsFromP(iPFrom)
                Next
            End If
        Next
        ' Reverse view: each [estimated, actual] row is divided by the number of individuals
        ' assigned to that estimated population.
        For iPTo = 0 To nPops - 1
            If popTotsToP(iPTo) <> 0 Then
                For iPFrom = 0 To nPops - 1
                    popCameFrom_P(iPTo, iPFrom) = popCameFrom_P(iPTo, iPFrom) / popTotsToP(iPTo)
                Next
            End If
        Next
        For iGFrom = 0 To mData.NGroups - 1
            If ruTotsFromG(iGFrom) > 0 Then
                For iGTo = 0 To mData.NGroups - 1
                    ruAssignedTo_G(iGFrom, iGTo) = ruAssignedTo_G(iGFrom, iGTo) / ruTotsFromG(iGFrom)
                Next
            End If
        Next
        For iGTo = 0 To mData.NGroups - 1
            If ruTotsToG(iGTo) > 0 Then
                For iGFrom = 0 To mData.NGroups - 1
                    ruCameFrom_G(iGTo, iGFrom) = ruCameFrom_G(iGTo, iGFrom) / ruTotsToG(iGTo)
                Next
            End If
        Next
        ' The end time is taken after normalising but before the formatting and the file write.
        Dim dtmTimeEnd As Date = Now()
        ' Two headers: sbTotals, for the screen, calls SimulationHeader with False, and sb, for
        ' the file, calls it with True.
        sbTotals.Append(simControl.SimulationHeader("Assignment test simulation", False))
        sb.Append(simControl.SimulationHeader("Assignment test simulation", True))
        sbTotals.AppendLine()
        sbTotals.Append("Proportion of individuals correctly assigned to POPULATION (in all simulations)" & vbCrLf)
        sbTotals.AppendLine()
        sbTotals.Append(Space(mData.MaxLengthPopRUID) & vbTab & "N" & vbTab & "% Correct" & vbCrLf)
        sbTotals.AppendLine()
        ' The diagonal of the normalised matrix gives percent correct; N is the number of
        ' individuals from that population across all simulations.
        For iPFrom = 0 To mData.NPops - 1
            sbTotals.Append(mData.PopIDs(iPFrom).PadRight(mData.PopIDsMaxLength) & vbTab & _
                            popTotsFromP(iPFrom) & vbTab & _
                            Format(popAssignedTo_P(iPFrom, iPFrom), "0.0%") & vbCrLf)
        Next
        sbTotals.AppendLine()
        sbTotals.AppendLine()
        If mData.NGroups > 0 Then
            sbTotals.Append("Proportion of individuals correctly assigned to REPORTING GROUP (in all simulations)" & vbCrLf)
            sbTotals.AppendLine()
            sbTotals.Append(Space(mData.MaxLengthPopRUID) & vbTab & "N" & vbTab & "% Correct" & vbCrLf)
            sbTotals.AppendLine()
            ' Group-level percent correct is reported per source population, as the share of its
            ' individuals assigned to any population in its own group.
            For iPFrom = 0 To mData.NPops - 1
                iGFrom = mData.GroupIndexOfPops(iPFrom)
                sbTotals.Append(mData.PopIDs(iPFrom).PadRight(mData.PopIDsMaxLength) & vbTab & _
                                popTotsFromP(iPFrom) & vbTab & _
                                Format(popAssignedTo_G(iPFrom, iGFrom), "0.0%") & vbCrLf)
            Next
            sbTotals.AppendLine()
            sbTotals.AppendLine()
        End If

        '-------- Here we are writing out a summary of where individuals in the mixture were assigned TO.
        sb.Append("Where were individuals assigned TO?" & vbCrLf)
        sb.AppendLine()
        sb.Append(vbTab & "Row labels indicate the ACTUAL origin of individuals." & vbCrLf)
        sb.Append(vbTab & "Column labels indicate the ESTIMATED origin of individuals." & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()
        sb.Append(vbTab & "Results: Population by Population" & vbCrLf)
        sb.Append(vbTab & vbTab)
        For iPTo = 0 To nPops - 1
            sb.Append(mData.PopIDs(iPTo))
            If iPTo < nPops - 1 Then sb.Append(vbTab) Else sb.AppendLine()
        Next
        For iPFrom = 0 To nPops - 1
            ' Populations that never appeared in a simulated mixture are left out of the
            ' proportion tables.
            If popTotsFromP(iPFrom) > 0 Then
                sb.Append(vbTab)
                sb.Append(mData.PopIDs(iPFrom) & vbTab)
                For iPTo = 0 To nPops - 1
                    value = popAssignedTo_P(iPFrom, iPTo)
                    sb.Append(value.ToString("0.0000"))
                    If iPTo < nPops - 1 Then sb.Append(vbTab) Else sb.AppendLine()
                Next
            End If
        Next
        sb.AppendLine()
        If mData.NGroups > 0 Then
            sb.Append(vbTab & "Results: Population by Reporting Unit" & vbCrLf)
            sb.Append(vbTab & vbTab)
            For iGTo = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(iGTo))
                If iGTo < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
            Next
            For iPFrom = 0 To nPops - 1
                If popTotsFromP(iPFrom) > 0 Then
                    sb.Append(vbTab & mData.PopIDs(iPFrom) & vbTab)
                    For iGTo = 0 To mData.NGroups - 1
                        value = CDbl(popAssignedTo_G(iPFrom, iGTo))
                        sb.Append(value.ToString("0.0000"))
                        If iGTo < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
                    Next
                End If
            Next
            sb.AppendLine() : sb.AppendLine()
        End If
        If mData.NGroups > 0 Then
            sb.Append(vbTab & "Results: Reporting Unit by Reporting Unit" & vbCrLf)
            sb.Append(vbTab & vbTab)
            For iGTo = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(iGTo))
                If iGTo < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
            Next
            For iGFrom = 0 To mData.NGroups - 1
                If ruTotsFromG(iGFrom) > 0 Then
                    sb.Append(vbTab & mData.GroupIDs(iGFrom) & vbTab)
                    For iGTo = 0 To mData.NGroups - 1
                        value = CDbl(ruAssignedTo_G(iGFrom, iGTo))
                        sb.Append(value.ToString("0.0000"))
                        If iGTo < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
                    Next
                End If
            Next
        End If
        sb.AppendLine()
        sb.AppendLine()
        sb.AppendLine()

        '-------- Here we are writing out a summary of where individuals in the mixture came FROM.
        sb.Append("Where did individuals come FROM?" & vbCrLf & vbCrLf)
        sb.Append(vbTab & "Row labels below indicate the ESTIMATED origin of individuals." & vbCrLf)
        sb.Append(vbTab & "Column labels below indicate the ACTUAL origin of individuals." & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()
        sb.Append(vbTab & "Results: Population by Population" & vbCrLf)
        sb.Append(vbTab & vbTab)
        For iPFrom = 0 To nPops - 1
            sb.Append(mData.PopIDs(iPFrom))
            If iPFrom < nPops - 1 Then sb.Append(vbTab) Else sb.AppendLine()
        Next
        For iPTo = 0 To nPops - 1
            If popTotsToP(iPTo) > 0 Then
                sb.Append(vbTab & mData.PopIDs(iPTo) & vbTab)
                For iPFrom = 0 To nPops - 1
                    value = popCameFrom_P(iPTo, iPFrom)
                    sb.Append(value.ToString("0.0000"))
                    If iPFrom < nPops - 1 Then sb.Append(vbTab) Else sb.AppendLine()
                Next
            End If
        Next
        sb.AppendLine()
        If mData.NGroups > 0 Then
            sb.Append(vbTab & "Results: Reporting Unit by Reporting Unit" & vbCrLf)
            sb.Append(vbTab & vbTab)
            For iGFrom = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(iGFrom))
                If iGFrom < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
            Next
            For iGTo = 0 To mData.NGroups - 1
                If ruTotsToG(iGTo) > 0 Then
                    sb.Append(vbTab & mData.GroupIDs(iGTo) & vbTab)
                    For iGFrom = 0 To mData.NGroups - 1
                        value = ruCameFrom_G(iGTo, iGFrom)
                        sb.Append(value.ToString("0.0000"))
                        If iGFrom < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
                    Next
                End If
            Next
        End If
        sb.AppendLine()
        sb.AppendLine()
        sb.Append("RAW DATA" & vbCrLf)
        sb.AppendLine()
        sb.Append(vbTab & "Row labels indicate the ACTUAL origin of individuals." & vbCrLf)
        sb.Append(vbTab & "Column labels indicate the ESTIMATED origin of individuals." & vbCrLf)
        sb.AppendLine()
        sb.Append(sbOut.ToString)
        sb.AppendLine()
        sb.AppendLine()
        sb.AppendLine()
        sb.Append("This output file is <tab> delimited. It can be copied and pasted directly into a Microsoft Excel spreadsheet.")
        sbTotals.Append("Additional results have been written to: " & simControl.strOutFile & vbCrLf)
        sbTotals.AppendLine()
        sbTotals.Append("Run time: " & RunTimeToString(dtmTimeStart, dtmTimeEnd))
        If tabsData.Contains(tabOutput) = False Then tabsData.TabPages.Add(tabOutput)
        rtbOutput.Text = sbTotals.ToString
        tabsData.SelectedTab = tabOutput
        pbarONCOR.Visible = False
        lblStatus.Text = "Ready"
        Me.Update()
        ' The file is written after the screen is updated, and the closing message names it.
        FileProcedures.Files_WriteToFile(simControl.strOutFile, sb.ToString)
        MessageBox.Show("Results have been written to the file:" & vbCrLf & vbCrLf & _
                        simControl.strOutFile, _
                        "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    ''' <summary>
    ''' Leave-one-out test on the baseline alone. LeaveOneOutAssignmentTest returns counts indexed
    ''' [source population, assigned population]. Row sums give each population's size, the diagonal
    ''' divided by the row sum gives percent correct, and the largest off-diagonal cell gives the
    ''' most frequent wrong population. When groups exist, the columns are folded into groups for
    ''' the same statistics.
    ''' </summary>
    Private Sub LeaveOneOutTestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaveOneOutTestToolStripMenuItem.Click
        Dim sb As New StringBuilder
        If mData Is Nothing Then
            MessageBox.Show("You need to open a 'baseline' data file first.", "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.Update()
        Dim iAssignedFrom_G(,) As Integer = mData.LeaveOneOutAssignmentTest
        Dim iPopTotals(mData.NPops - 1) As Integer
        Dim iAssignedFrom_G_ByGroup(,) As Integer
        Dim i, j As Integer
        For i = 0 To mData.NPops - 1
            For j = 0 To mData.NPops - 1
                iPopTotals(i) += iAssignedFrom_G(i, j)
            Next
        Next
        sb.Append("ONCOR Output" & vbCrLf)
        sb.Append(Now() & vbCrLf)
        sb.Append("Baseline ID = " & mData.ID & vbCrLf)
        sb.Append("Baseline file = " & System.IO.Path.GetFileName(mData.FileName) & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()
        sb.Append("PROPORTION OF BASELINE INDIVIDUALS CORRECTLY ASSIGNED TO POPULATION" & vbCrLf)
        sb.AppendLine()
        sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & "N" & vbTab & "% Correct" & vbTab & "Largest Misidentification" & vbCrLf)
        sb.AppendLine()
        Dim iPctCorrectly As Double
        Dim iLargestMisid As Integer
        Dim iLargestMisidPop As Integer
        Dim nJ As Integer
        For nJ = 0 To mData.NPops - 1
            ' A population with no individuals gives 0/0, which is NaN for Doubles rather than an
            ' exception.
            iPctCorrectly = iAssignedFrom_G(nJ, nJ) / iPopTotals(nJ)
            iLargestMisid = 0
            iLargestMisidPop = -1
            Dim k As Integer
            ' A strict > keeps the first population on a tie, and the -1 marker means no
            ' misassignment was found; the misidentification columns are written only when one
            ' was.
            For k = 0 To mData.NPops - 1
                If k <> nJ Then
                    If iAssignedFrom_G(nJ, k) > iLargestMisid Then
                        iLargestMisid = iAssignedFrom_G(nJ, k)
                        iLargestMisidPop = k
                    End If
                End If
            Next
            sb.Append(mData.PopIDs(nJ).PadRight(mData.MaxLengthPopRUID))
            sb.Append(vbTab)
            sb.Append(iPopTotals(nJ))
            sb.Append(vbTab)
            sb.Append(Format(iPctCorrectly, "0.0%"))
            If iLargestMisid > 0 Then
                sb.Append(vbTab)
                sb.Append(vbTab)
                sb.Append(mData.PopIDs(iLargestMisidPop).PadRight(mData.MaxLengthPopRUID))
                sb.Append(vbTab)
                sb.Append(Format(iLargestMisid / iPopTotals(nJ), "0.0%"))
            End If
            sb.AppendLine()
        Next
        If mData.NGroups > 0 Then
            ReDim iAssignedFrom_G_ByGroup(mData.NPops - 1, mData.NGroups - 1)
            Dim i2, iRUAssignedTo As Integer
            ' Folds the columns into groups: the count of individuals from population i2 assigned
            ' to population j is added to the cell for j's group, while rows stay populations.
            For i2 = 0 To mData.NPops - 1
                For j = 0 To mData.NPops - 1
                    iRUAssignedTo = mData.GroupIndexOfPops(j)
                    iAssignedFrom_G_ByGroup(i2, iRUAssignedTo) = iAssignedFrom_G_ByGroup(i2, iRUAssignedTo) + iAssignedFrom_G(i2, j)
                Next
            Next
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine()
            sb.Append("PROPORTION OF BASELINE INDIVIDUALS CORRECTLY ASSIGNED TO REPORTING GROUP" & vbCrLf)
            sb.AppendLine()
            sb.Append(Space(mData.MaxLengthPopRUID) & vbTab & "N" & vbTab & "% Correct" & vbTab & "Largest Misidentification" & vbCrLf)
            sb.AppendLine()
            For nJ = 0 To mData.NPops - 1
                Dim iSelfID As Integer = mData.GroupIndexOfPops(nJ)
                ' Correct at group level means assigned to any population of the same group.
                iPctCorrectly = iAssignedFrom_G_ByGroup(nJ, iSelfID) / iPopTotals(nJ)
                iLargestMisid = 0
                iLargestMisidPop = -1
                Dim k As Integer
                For k = 0 To mData.NGroups - 1
                    If k <> iSelfID Then
                        If iAssignedFrom_G_ByGroup(nJ, k) > iLargestMisid Then
                            iLargestMisid = iAssignedFrom_G_ByGroup(nJ, k)
                            iLargestMisidPop = k
                        End If
                    End If
                Next
                sb.Append(mData.PopIDs(nJ).PadRight(mData.MaxLengthPopRUID))
                sb.Append(vbTab)
                sb.Append(iPopTotals(nJ))
                sb.Append(vbTab)
                sb.Append(Format(iPctCorrectly, "0.0%"))
                If iLargestMisid > 0 Then
                    sb.Append(vbTab)
                    sb.Append(vbTab)
                    sb.Append(mData.GroupIDs(iLargestMisidPop).PadRight(mData.MaxLengthPopRUID))
                    sb.Append(vbTab)
                    sb.Append(Format(iLargestMisid / iPopTotals(nJ), "0.0%"))
                End If
                sb.AppendLine()
            Next

        End If

        ' A cancelled save ends the handler before anything is shown, even though the test has
        ' already run.
        Dim strSaveAs As String = FileProcedures.Files_GetFileNameToSaveAs("Text file | .txt", "Save RESULTS as...")
        If strSaveAs = "" Then Exit Sub
        ' The screen text is captured here, before the raw matrices are appended, so only the file
        ' gets them.
        rtbOutput.Text = sb.ToString & vbCrLf & vbCrLf & "<The raw data for this analysis has been written to " & strSaveAs & " >"
        tabOutput.Show()
        tabsData.SelectedTab = tabOutput
        Me.Update()

        sb.AppendLine()
        sb.AppendLine()
        sb.Append("RESULTS: POPULATION by POPULATION" & vbCrLf)
        sb.AppendLine()
        sb.Append("ROWS list where individuals were FROM." & vbCrLf)
        sb.Append("COLUMNS list where individuals were assigned TO." & vbCrLf)
        sb.AppendLine()
        sb.Append(vbTab)
        For i = 0 To mData.NPops - 1
            sb.Append(mData.PopIDs(i))
            If i < mData.NPops - 1 Then sb.Append(vbTab) Else sb.AppendLine()
        Next i
        For nJ = 0 To mData.NPops - 1
            sb.Append(mData.PopIDs(nJ) & vbTab)
            For i = 0 To mData.NPops - 1
                sb.Append(iAssignedFrom_G(nJ, i))
                If i < mData.NPops - 1 Then sb.Append(vbTab) Else sb.AppendLine()
            Next
        Next
        If mData.NGroups > 0 Then
            sb.AppendLine()
            sb.AppendLine()
            sb.Append("RESULTS: GROUP by GROUP" & vbCrLf)
            sb.AppendLine()
            sb.Append("ROWS list where individuals were FROM." & vbCrLf)
            sb.Append("COLUMNS list where individuals were assigned TO." & vbCrLf)
            sb.AppendLine()
            sb.Append(vbTab)
            Dim ii As Integer
            For ii = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(ii))
                If ii < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
            Next
            For i = 0 To mData.NPops - 1
                sb.Append(mData.PopIDs(i) & vbTab)
                For ii = 0 To mData.NGroups - 1
                    sb.Append(iAssignedFrom_G_ByGroup(i, ii))
                    If ii < mData.NGroups - 1 Then sb.Append(vbTab) Else sb.AppendLine()
                Next
            Next i
        End If

        ' The file receives the summary plus both raw count tables, after two blank lines.
        FileProcedures.Files_WriteToFile(strSaveAs, vbCrLf & vbCrLf & sb.ToString)

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' End stops the program at once, closing all forms.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub
    ''' <summary>
    ''' Assigns each mixture individual to baseline populations and groups. After an EM estimate,
    ''' OriginsEstimate_SortedProbs gives each individual's populations and groups ranked by
    ''' probability, and OriginsEstimate_AllProbabilities gives the full probability matrices. The
    ''' screen shows each individual's best estimate; the file lists the ranked estimates and every
    ''' probability.
    ''' </summary>
    Private Sub AssignmentTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignIndividualsToBaselinePopulationToolStripMenuItem.Click
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If
        If mData.NMixture = 0 Then
            If OpenMixtureFile() = False Then Exit Sub
        End If

        Dim sbOutput As New StringBuilder
        Dim sb As New StringBuilder
        Dim strSaveAs = FileProcedures.Files_GetFileNameToSaveAs("Text file | *.txt", "Save OUTPUT to...")
        If strSaveAs = "" Then Exit Sub
        Me.Update()
        lblStatus.Text = "Assigment tests running..."
        Me.Update()
        Dim iOrderFrom, iMixtureOrder, k As Integer
        Dim mixtureEstimate() As Double = mData.MixtureEstimates_EM("RM")
        Dim oFromP(,), oFromG(,) As Integer
        Dim pFromP(,), pFromG(,) As Double
        ' oFromP and pFromP are indexed [individual, rank]: rank 0 is the most likely population
        ' and its probability. oFromG and pFromG do the same for groups.
        mData.OriginsEstimate_SortedProbs(oFromP, pFromP, oFromG, pFromG, mixtureEstimate, "RM")
        Dim pMixToP(,), pMixToG(,) As Double
        mData.OriginsEstimate_AllProbabilities(pMixToP, pMixToG, mixtureEstimate)

        Dim iOrderFromP(mData.NMixture - 1), iOrderFromG(mData.NMixture - 1) As Integer
        Dim iMixtureOrderP(mData.NMixture - 1) As Integer, iMixtureOrderG(mData.NMixture - 1) As Integer
        For iMixtureOrder = 0 To mData.NMixture - 1
            ' Column 0 of oFromP and oFromG is printed as the best estimate for each fish.
            ' iMixtureOrderP and iMixtureOrderG start as 0, 1, 2, ..., so without sorting the rows
            ' follow the mixture file order.
            iOrderFromP(iMixtureOrder) = oFromP(iMixtureOrder, 0)
            iMixtureOrderP(iMixtureOrder) = iMixtureOrder
            If mData.NGroups > 0 Then iOrderFromG(iMixtureOrder) = oFromG(iMixtureOrder, 0)
            If mData.NGroups > 0 Then iMixtureOrderG(iMixtureOrder) = iMixtureOrder
        Next

        Dim ansR As DialogResult
        ansR = MessageBox.Show("Do you want to sort the results according to the estimated population of origin?" & vbCrLf & vbCrLf & _
                               "If you click 'no' results will be presented in the same order as in the mixture data file." _
                               , "ONCOR - Assignment tests", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If ansR = DialogResult.Yes Then
            ' On Yes, ParallelBubbleSort reorders the two arrays together, and the printing loops
            ' then follow iMixtureOrderP and iMixtureOrderG.
            ParallelBubbleSort(iMixtureOrderP, iOrderFromP)
            If mData.NGroups > 0 Then ParallelBubbleSort(iMixtureOrderG, iOrderFromG)
        End If
        Dim nLength As Integer
        Dim iG As Integer
        ' nLength becomes the longest of the group, population and mixture IDs, and is used to pad
        ' the screen columns.
        If mData.NGroups > 0 Then
            For iG = 0 To mData.NGroups - 1
                If Len(mData.GroupIDs(iG)) > nLength Then nLength = Len(mData.GroupIDs(iG))
            Next
        End If
        Dim i, j As Integer
        For j = 0 To mData.NPops - 1
            If Len(mData.PopIDs(j)) > nLength Then nLength = Len(mData.PopIDs(j))
        Next
        For k = 0 To mData.NMixture - 1
            If Len(mData.MixtureIDs(k)) > nLength Then nLength = Len(mData.MixtureIDs(k))
        Next

        sbOutput.Append("ONCOR Output" & vbCrLf & _
                  Now() & vbCrLf)
        sbOutput.AppendLine()
        sbOutput.Append("Baseline ID".PadRight(16) & mData.ID & vbCrLf)
        sbOutput.Append("Baseline file".PadRight(16) & mData.FileName & vbCrLf)
        sbOutput.Append("Mixture ID".PadRight(16) & mData.MixtureID & vbCrLf)
        sbOutput.Append("Mixture file".PadRight(16) & mData.MixtureFile & vbCrLf)
        sbOutput.Append("N Mixture".PadRight(16) & mData.NMixture & vbCrLf)
        sbOutput.AppendLine()
        sbOutput.AppendLine()

        sb.Append("ONCOR Output" & vbCrLf & _
                  Now() & vbCrLf)
        sb.AppendLine()
        sb.Append("Baseline ID" & vbTab & mData.ID & vbCrLf)
        sb.Append("Baseline file" & vbTab & mData.FileName & vbCrLf)
        sb.Append("Mixture ID" & vbTab & mData.MixtureID & vbCrLf)
        sb.Append("Mixture file" & vbTab & mData.MixtureFile & vbCrLf)
        sb.Append("N Mixture" & vbTab & mData.NMixture & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()
        sb.Append("Note: this file is <tab> delimitted so that it can be copied and pasted into a spreadsheet for easy reading." & vbCrLf)
        sb.AppendLine()
        sb.AppendLine()

        sbOutput.Append("RESULTS BY POPULATION" & vbCrLf & vbCrLf)
        sb.Append("RESULTS BY POPULATION" & vbCrLf & vbCrLf)

        sbOutput.Append("IND".PadRight(nLength) & vbTab & "ORIGIN".PadRight(nLength) & vbTab & "PROBABILITY" & vbCrLf)
        sb.Append("IND" & vbTab & "Best Estimate" & vbTab & "Probability" & vbTab & "2nd Best Estimate" & vbTab & "Probability" & vbTab & "3rd Best Estimate, etc." & vbCrLf)
        For i = 0 To mData.NMixture - 1
            Dim iInd As Integer = iMixtureOrderP(i)
            sbOutput.Append(mData.MixtureIDs(iInd).PadRight(nLength) & vbTab)
            sb.Append(mData.MixtureIDs(iInd))
            Dim pSum As Double = 0
            ' Ranks are listed until the cumulative probability reaches 0.99. With probabilities
            ' 0.90, 0.07 and 0.025 the loop stops after the third rank, at a sum of 0.995. The
            ' screen version keeps only rank 0.
            For iOrderFrom = 0 To mData.NPops - 1
                Dim iPopEstimate As Integer = oFromP(iInd, iOrderFrom)
                Dim pProb As Double = pFromP(iInd, iOrderFrom)
                pSum = pSum + pProb
                If iOrderFrom = 0 Then
                    sbOutput.Append(mData.PopIDs(iPopEstimate).PadRight(nLength) & vbTab & Format(pProb, "0.0000"))
                End If
                sb.Append(vbTab & mData.PopIDs(iPopEstimate) & vbTab & Format(pProb, "0.0000"))
                If pSum >= 0.99 Then Exit For
            Next
            sbOutput.AppendLine()
            sb.AppendLine()
        Next
        If mData.NGroups > 0 Then
            sbOutput.AppendLine()
            sbOutput.AppendLine()
            sb.AppendLine()
            sb.AppendLine()
            sbOutput.Append("RESULTS BY REPORTING GROUP" & vbCrLf & vbCrLf)
            sb.Append("RESULTS BY REPORTING GROUP" & vbCrLf & vbCrLf)
            sbOutput.Append("IND".PadRight(nLength) & vbTab & "ORIGIN".PadRight(nLength) & vbTab & "PROBABILITY" & vbCrLf)
            sb.Append("IND" & vbTab & "Best Estimate" & vbTab & "Probability" & vbTab & "2nd Best Estimate" & vbTab & "Probability" & vbTab & "3rd Best Estimate, etc." & vbCrLf)
            For i = 0 To mData.NMixture - 1
                Dim iInd As Integer = iMixtureOrderG(i)
                sbOutput.Append(mData.MixtureIDs(iInd).PadRight(nLength) & vbTab)
                sb.Append(mData.MixtureIDs(iInd))
                Dim pSum As Double = 0
                For iOrderFrom = 0 To mData.NGroups - 1
                    Dim iGroupEstimate As Integer = oFromG(iInd, iOrderFrom)
                    Dim pProb As Double = pFromG(iInd, iOrderFrom)
                    pSum = pSum + pProb
                    If iOrderFrom = 0 Then
                        sbOutput.Append(mData.GroupIDs(iGroupEstimate).PadRight(nLength) & vbTab & Format(pProb, "0.0000"))
                    End If
                    sb.Append(vbTab & mData.GroupIDs(iGroupEstimate) & vbTab & Format(pProb, "0.0000"))
                    If pSum >= 0.99 Then Exit For
                Next
                sbOutput.AppendLine()
                sb.AppendLine()
            Next
            sbOutput.Append(vbCrLf & vbCrLf)
        End If
        sbOutput.Append(vbCrLf & vbCrLf)
        sbOutput.Append("Additional results have been written to " & strSaveAs)
        sb.AppendLine()
        sb.AppendLine()
        sb.Append("PROBABILITY OF EACH INDIVIDUAL IN THE MIXTURE BELONGING TO EACH BASELINE POPULATION" & vbCrLf)
        sb.AppendLine()
        sb.Append(vbTab)
        For iOrderFrom = 0 To mData.NPops - 1
            sb.Append(mData.PopIDs(iOrderFrom))
            If iOrderFrom < mData.NPops - 1 Then
                sb.Append(vbTab)
            End If
        Next iOrderFrom
        sb.AppendLine()
        ' The full probability table follows mixture file order, whatever sort choice was made
        ' above.
        For i = 0 To mData.NMixture - 1
            sb.Append(mData.MixtureIDs(i) & vbTab)
            For iOrderFrom = 0 To mData.NPops - 1
                sb.Append(Format(pMixToP(i, iOrderFrom), "0.000000"))
                If iOrderFrom < mData.NPops - 1 Then
                    sb.Append(vbTab)
                End If
            Next iOrderFrom
            sb.AppendLine()
        Next i
        If mData.NGroups > 0 Then
            sb.AppendLine()
            sb.AppendLine()
            sb.Append("PROBABILITY OF EACH INDIVIDUAL IN THE MIXTURE BELONGING TO EACH REPORTING GROUP" & vbCrLf)
            sb.AppendLine()
            Dim ii As Integer
            sb.Append(vbTab)
            For iG = 0 To mData.NGroups - 1
                sb.Append(mData.GroupIDs(iG))
                If iG < mData.NGroups - 1 Then sb.Append(vbTab)
            Next iG
            sb.AppendLine()
            For i = 0 To mData.NMixture - 1
                sb.Append(mData.MixtureIDs(i) & vbTab)
                For ii = 0 To mData.NGroups - 1
                    sb.Append(Format(pMixToG(i, ii), "0.000000"))
                    If ii < mData.NGroups - 1 Then sb.Append(vbTab)
                Next
                sb.AppendLine()
            Next
        End If
        sb.AppendLine()
        sb.AppendLine()


        FileProcedures.Files_WriteToFile(strSaveAs, sb.ToString)

        If tabsData.Contains(tabOutput) = False Then tabsData.TabPages.Add(tabOutput)
        rtbOutput.Text = sbOutput.ToString
        tabsData.SelectedTab = tabOutput
        lblStatus.Text = "Ready"
        Me.Update()
    End Sub

    ''' <summary>
    ''' Clears the shared baseline and every text box, so the next analysis will prompt for a
    ''' baseline again.
    ''' </summary>
    Private Sub CloseBaselineToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBaselineToolStripMenuItem.Click
        mData = Nothing
        rtbOutput.Text = ""
        rtbMixture.Text = ""
        rtbReportingGroups.Text = ""
        rtbBaseline.Text = ""
        tabsData.SelectedTab = tabBaseline
    End Sub

    ''' <summary>
    ''' Opens a non-modal help window on every click, so several can be open at once.
    ''' </summary>
    Private Sub ContactForHelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactForHelpToolStripMenuItem.Click
        Dim frmHelp As New frmONCORAssistance
        frmHelp.Show()
    End Sub

    Private Sub rtbBaseline_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbBaseline.TextChanged

    End Sub

    ''' <summary>
    ''' Simulates one mixture sample from the loaded baseline, using fishery proportions read from a
    ''' file. The sample is stored in mData as the current mixture and written in GENEPOP layout: a
    ''' title line, comma-separated locus names, a POP line, then the genotypes.
    ''' </summary>
    Private Sub SimulateSingleMixtureSample_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        If mData Is Nothing Then
            If OpenBaseline() = False Then Exit Sub
        End If
        Dim simControl As New CGSISimulationControl(mData)

        Dim iLocus As Integer
        Dim dialogFileToOpen As New OpenFileDialog
        Dim dialogFileToSaveAs As New SaveFileDialog
        Dim sb As New StringBuilder

        With dialogFileToOpen
            .Title = "Open a FISHERY file"
            .Filter = "Text files | *.txt"
            .ShowDialog()
        End With
        If dialogFileToOpen.FileName = "" Then Exit Sub

        If simControl.ReadFISHERYFile(dialogFileToOpen.FileName) = False Then Exit Sub
        Me.Update()

        With dialogFileToSaveAs
            .Title = "Save results to.."
            .Filter = "Text Files | *.txt"
            .AddExtension = True
            .ShowDialog()
        End With
        If dialogFileToSaveAs.FileName = "" Then Exit Sub
        Me.Update()
        ' When the fishery file gave no mixture size the user is asked for one, and the second
        ' test exits if it is still 0.
        If simControl.NMixture = 0 Then simControl.AskUserForNMixture()
        If simControl.NMixture = 0 Then Exit Sub

        Me.Update()
        ' SimulateMixtureForEmpiricalBaseline changes mData itself, so later analyses use the
        ' simulated mixture, as the closing message says.
        mData.SimulateMixtureForEmpiricalBaseline("RV", simControl.FisheryProportionsControl, simControl.NMixture)

        sb.Append("<Simulated mixture data from " & mData.FileName & ">" & vbCrLf)
        For iLocus = 0 To mData.NLoci - 1
            sb.Append(mData.LocusIDs(iLocus))
            If iLocus < mData.NLoci - 1 Then sb.Append(", ") Else sb.AppendLine()
        Next
        sb.Append("POP" & vbCrLf)
        sb.Append(mData.MixtureGenotypesGENEPOPToString)

        ' The same GENEPOP text is saved to the chosen file and shown on the mixture tab.
        FileProcedures.Files_WriteToFile(dialogFileToSaveAs.FileName, sb.ToString)
        Me.rtbMixture.Text = sb.ToString

        Me.tabMixture.Show()
        Me.tabsData.SelectedTab = tabMixture
        Me.Update()

        MessageBox.Show("Simulation complete." & vbCrLf & vbCrLf & _
                        "The simulated mixture is loaded in memory so that you can analzye it now." & vbCrLf & _
                        "The data has also been written to " & System.IO.Path.GetFileName(dialogFileToSaveAs.FileName), _
                        "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub

End Class
