Imports System.Reflection
Imports ONCOR.Tests.TestSupport

''' <summary>
''' The simulation jobs. Those run from a control dialog are started from their menu items with the
''' dialog and the closing message answered; the others are joined as their handlers join them.
''' </summary>
Public Class SimulationJobTests

    ''' <summary>
    ''' A main window holding the baseline and groups in strFolder, as File > Open leaves it.
    ''' </summary>
    Private Shared Function MainWindowWith(ByVal strFolder As String) As frmONCORMain
        ' The baseline and groups are read from the temporary copy, so every output file the jobs
        ' write lands in the same folder, next to the inputs.
        Dim Data As New CBaselineMixture
        Assert.True(Data.ReadGENEPOPFile(Path.Combine(strFolder, "simbaseline.txt")))
        Assert.True(Data.ReadGroups(Path.Combine(strFolder, "groups.txt")))
        Dim Main As New frmONCORMain
        ' mData is a non-public instance field, so reflection is the only way the test can set it;
        ' GetField returns Nothing if the field is renamed, and SetValue then throws before any
        ' test runs.
        GetType(frmONCORMain).GetField("mData", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Main, Data)
        Return Main
    End Function

    <Fact>
    Public Sub HundredPercentRaw_UncheckedPopulationLeftOutAndSampleSizesFromAnotherFolder()
        Dim strFolder As String = TempFolder("simbaseline.txt", "groups.txt")
        ' The sample sizes sit in a second temporary folder, so the job can find them only through
        ' the path preset on the dialog, not by looking next to the baseline.
        Dim strSizes As String = Path.Combine(TempFolder("samplesizes.txt"), "samplesizes.txt")
        Dim Main As frmONCORMain = MainWindowWith(strFolder)
        ' The answers run in order: Fill takes the control dialog and clicks OK, then Press("OK")
        ' closes the message shown when the job ends.
        WithAnswers(Sub() Main.SimulationsToolStripMenuItem.PerformClick(),
                    Fill(Of frmControl100PercentSimulations)(
                        Sub(f)
                            ' Unchecking entry 1 (PopB, as the last assertion shows) removes it
                            ' from the populations simulated.
                            f.chkPops.SetItemChecked(1, False)
                            f.chkPops.SelectedIndex = 1
                            f.radOpenSampleSizeFile.Checked = True
                            f.ControlOpenFileDialog.FileName = strSizes
                            f.radRawData.Checked = True
                            f.txtNMixture.Text = "40"
                            f.txtNSimulations.Text = "3"
                            f.txtOutputFile.Text = "raw100"
                            f.cmdOK.PerformClick()
                        End Sub),
                    Press("OK"))
        ' The output name is typed without an extension, and the job writes it as raw100.txt in
        ' the baseline's folder.
        Dim strLines() As String = File.ReadAllLines(Path.Combine(strFolder, "raw100.txt"))
        ' a header, then per simulation and simulated population one population row and one row a group
        Assert.Equal(1 + 3 * 2 * 3, strLines.Length)
        ' The rows keep the baseline numbering, 0 for PopA and 2 for PopC, even with PopB left
        ' out. Three simulations of two populations give these 6 population rows.
        Assert.Equal(6, strLines.Count(Function(s) s.StartsWith("0" & vbTab & "PopA" & vbTab & "PopA") OrElse s.StartsWith("2" & vbTab & "PopC" & vbTab & "PopC")))
        ' PopB must be absent from every row, both as a simulated population and as an estimate.
        Assert.DoesNotContain(strLines, Function(s) s.Contains("PopB"))
    End Sub

    <Fact>
    Public Sub HundredPercentMixture_EstimatedBackMostlyToItsOwnPopulation()
        Dim Data As CBaselineMixture = OpenBaseline("simbaseline.txt")
        For Each strMethod As String In {"ANDERSON", "RV", "NONE"}
            ' Each method bootstraps a mixture drawn only from population 1. ANDERSON is estimated
            ' with its own key; RV and NONE are both estimated with RM.
            Dim Estimate() As Double = Data.NewBaselineMixtureBootstrapped(strMethod, {0, 50, 0}, Data.SampleSizes, 0).MixtureEstimates_EM(If(strMethod = "ANDERSON", strMethod, "RM"))
            ' The message shows all three estimates, so a failure reports where the mixture was
            ' assigned instead.
            Assert.True(Estimate(1) > 0.8, strMethod & ": " & String.Join(" ", Estimate))
        Next
    End Sub

    <Fact>
    Public Sub RealisticFisherySummary_ActualColumnIsTheFisheryFile()
        Dim strFolder As String = TempFolder("simbaseline.txt", "groups.txt", "fishery_counts.txt")
        Dim Main As frmONCORMain = MainWindowWith(strFolder)
        WithAnswers(Sub() Main.ControlFileSimulationsToolStripMenuItem.PerformClick(),
                    Fill(Of frmControlRealisticFisherySimulations)(
                        Sub(f)
                            f.ControlOpenFileDialog_Fishery.FileName = Path.Combine(strFolder, "fishery_counts.txt")
                            ' Presetting FileName only fills the dialog; the fishery file is read
                            ' here directly, and the NMixture it yields then fills the mixture
                            ' size box.
                            Assert.True(f.Control.ReadFISHERYFile(f.ControlOpenFileDialog_Fishery.FileName))
                            f.txtNMixture.Text = CStr(f.Control.NMixture)
                            f.txtNSimulations.Text = "4"
                            f.txtOutputFile.Text = "summary.txt"
                            f.cmdOK.PerformClick()
                        End Sub),
                    Press("OK"))
        Dim strOutput As String = File.ReadAllText(Path.Combine(strFolder, "summary.txt"))
        ' The [.,] allows either decimal separator of the current culture. With NMixture 60,
        ' 0.5000 and 0.1667 stand for 30 and 10 fish.
        Assert.Matches("PopA\s+0[.,]5000\s", strOutput)
        Assert.Matches("PopC\s+0[.,]1667\s", strOutput)
        Assert.Matches("South\s+0[.,]1667\s", strOutput)
        ' The exact spacing checks the report's fixed column layout as well as the value.
        Assert.Contains("NMixture        60", strOutput)
    End Sub

    <Fact>
    Public Sub RealisticFisheryRaw_BootstrapFollowsTheSampleSizesFile()
        Dim strFolder As String = TempFolder("simbaseline.txt", "groups.txt")
        ' A fishery of 50 PopA fish and none from the others, so every simulated mixture is pure
        ' PopA.
        File.WriteAllText(Path.Combine(strFolder, "pureA.txt"), "All PopA" & vbLf & "PopA" & vbTab & "50" & vbLf & "PopB" & vbTab & "0" & vbLf & "PopC" & vbTab & "0" & vbLf)
        File.WriteAllText(Path.Combine(strFolder, "sizes.txt"), "Sizes" & vbLf & "PopA" & vbTab & "1000" & vbLf & "PopB" & vbTab & "SAME" & vbLf & "PopC" & vbTab & "SAME" & vbLf)
        Dim Main As frmONCORMain = MainWindowWith(strFolder)
        WithAnswers(Sub() Main.ControlFileSimulationsToolStripMenuItem.PerformClick(),
                    Fill(Of frmControlRealisticFisherySimulations)(
                        Sub(f)
                            f.ControlOpenFileDialog_Fishery.FileName = Path.Combine(strFolder, "pureA.txt")
                            Assert.True(f.Control.ReadFISHERYFile(f.ControlOpenFileDialog_Fishery.FileName))
                            f.txtNMixture.Text = CStr(f.Control.NMixture)
                            f.radOpenSampleSizeFile.Checked = True
                            f.ControlOpenFileDialog.FileName = Path.Combine(strFolder, "sizes.txt")
                            f.radRawData.Checked = True
                            f.txtNSimulations.Text = "2"
                            f.txtOutputFile.Text = "raw.txt"
                            f.cmdOK.PerformClick()
                        End Sub),
                    Press("OK"))
        ' the baseline is resampled with PopA's 2000 gene copies, so the pure PopA mixture is found
        Dim Rows = File.ReadAllLines(Path.Combine(strFolder, "raw.txt")).Where(Function(s) s.StartsWith("PopA" & vbTab)).ToArray()
        Assert.Equal(2, Rows.Length)
        ' vbTab(0) is the tab as a Char for Split. Column 2 of each PopA row, one row per
        ' simulation, must exceed 0.9.
        Assert.All(Rows, Sub(s) Assert.True(CDbl(s.Split(vbTab(0))(2)) > 0.9, s))
    End Sub

    <Fact>
    Public Sub AssignmentSimulation_FisheryFileThatFailsToReadIsNotKept()
        Dim strFolder As String = TempFolder("simbaseline.txt", "groups.txt")
        ' PopQ is not a baseline population, so reading this file fails with a message.
        File.WriteAllText(Path.Combine(strFolder, "bad.txt"), "Bad fishery" & vbLf & "PopA" & vbTab & "0.5" & vbLf & "PopQ" & vbTab & "0.5" & vbLf & "PopC" & vbTab & "0" & vbLf)
        Dim Main As frmONCORMain = MainWindowWith(strFolder)
        WithAnswers(Sub() Main.AssignmentTestSimulation.PerformClick(),
                    Fill(Of frmControlAssignment)(
                        Sub(f)
                            f.ControlOpenFileDialog_Fishery.FileName = Path.Combine(strFolder, "bad.txt")
                            ' The click is deferred so that this answer returns and is dequeued
                            ' first. Clicked directly, the file dialog's modal loop would run the
                            ' timer with this Fill still at the head, and Press("Open") would
                            ' never be reached.
                            f.BeginInvoke(New Action(AddressOf f.cmdSelectMixtureProportionsFile.PerformClick))
                        End Sub),
                    Press("Open"), Press("OK"),
                    Fill(Of frmControlAssignment)(
                        Sub(f)
                            f.txtNMixture.Text = "50"
                            f.txtNSimulations.Text = "2"
                            f.txtOutputFile.Text = "assign"
                            ' Deferred for the same reason. The dialog is expected to reappear
                            ' after the message, which is why the last answer cancels it.
                            f.BeginInvoke(New Action(AddressOf f.cmdOK.PerformClick))
                        End Sub),
                    Press("OK"),
                    Fill(Of frmControlAssignment)(Sub(f) f.cmdCancel.PerformClick()))
        ' The failed read must not leave a fishery behind, so no output file appears.
        Assert.False(File.Exists(Path.Combine(strFolder, "assign.txt")))
    End Sub

    <Fact>
    Public Sub AssignmentSimulation_PercentCorrectPerPopulationAndGroup()
        Dim strFolder As String = TempFolder("simbaseline.txt", "groups.txt", "fishery.txt")
        Dim Main As frmONCORMain = MainWindowWith(strFolder)
        WithAnswers(Sub() Main.AssignmentTestSimulation.PerformClick(),
                    Fill(Of frmControlAssignment)(
                        Sub(f)
                            f.ControlOpenFileDialog_Fishery.FileName = Path.Combine(strFolder, "fishery.txt")
                            Assert.True(f.Control.ReadFISHERYFile(f.ControlOpenFileDialog_Fishery.FileName))
                            f.txtNMixture.Text = "50"
                            f.txtNSimulations.Text = "3"
                            f.txtOutputFile.Text = "assign"
                            f.cmdOK.PerformClick()
                        End Sub),
                    Press("OK"))
        Assert.Contains("correctly assigned to REPORTING GROUP", Main.rtbOutput.Text)
        ' The groups capture PopA's count and the whole part of its percentage correct.
        Dim Correct = Text.RegularExpressions.Regex.Match(Main.rtbOutput.Text, "PopA\s+(\d+)\s+(\d+)[.,]\d%")
        ' At least one fish and more than half of PopA must be assigned correctly; on failure the
        ' message shows the whole output box.
        Assert.True(Correct.Success AndAlso CInt(Correct.Groups(1).Value) > 0 AndAlso CInt(Correct.Groups(2).Value) > 50, Main.rtbOutput.Text)
        Assert.Contains("RAW DATA", File.ReadAllText(Path.Combine(strFolder, "assign.txt")))
    End Sub

    <Fact>
    Public Sub SingleMixtureSample_WrittenAsGenepopAndOpenedAgain()
        Dim strFolder As String = TempFolder("simbaseline.txt", "fishery.txt")
        Dim Data As CBaselineMixture = OpenBaseline("simbaseline.txt")
        Dim Control As New CGSISimulationControl(Data)
        Assert.True(Control.ReadFISHERYFile(Path.Combine(strFolder, "fishery.txt")))
        Assert.Equal(0, Control.NMixture)
        ' Thirty fish, all simulated from population 1 under the RV key.
        Data.SimulateMixtureForEmpiricalBaseline("RV", {0, 1, 0}, 30)
        Dim strPath As String = Path.Combine(strFolder, "simulated.txt")
        ' The file is laid out as GENEPOP: a title line, the comma-separated locus names, POP,
        ' then the simulated genotypes.
        File.WriteAllText(strPath, "<Simulated>" & vbCrLf & String.Join(", ", Data.LocusIDs) & vbCrLf & "POP" & vbCrLf & Data.MixtureGenotypesGENEPOPToString())
        Dim Again As CBaselineMixture = OpenBaseline("simbaseline.txt")
        Assert.True(Again.OpenMixtureGENEPOP(strPath))
        Assert.Equal(30, Again.NMixture)
        ' The first simulated fish must be named PopB-1 after its source population.
        Assert.Equal("PopB-1", Again.MixtureIDs(0))
        Assert.True(Again.MixtureEstimates_EM("RM")(1) > 0.8)
        ' the RV key scores a fish by Hardy-Weinberg on the reduced-variance frequencies
        Dim Expected As Double = 1
        For k As Integer = 0 To Data.NLoci - 1
            Dim a As Integer = Data.MixtureGenotypes(0, k, 0), b As Integer = Data.MixtureGenotypes(0, k, 1)
            ' A homozygote adds p², a heterozygote 2pq. For example, alleles at 0.3 and 0.2 give 2
            ' · 0.3 · 0.2 = 0.12, and a 0.3 homozygote gives 0.09.
            Expected *= If(a = b, 1, 2) * Data.AlleleFrequencies_ReducedVar(1, k, a) * Data.AlleleFrequencies_ReducedVar(1, k, b)
        Next
        ' The ratio is compared with 1 because the multilocus product is tiny, and rounding both
        ' tiny values to 9 places would pass for almost any result.
        Assert.Equal(1.0, Data.ProbabilityMultilocusGenotypesFromBaseline("RV")(0, 1) / Expected, 9)
    End Sub

    <Fact>
    Public Sub ErrorDecomposition_SimulatedFisheriesAndUnknownPopulation()
        Dim strFolder As String = TempFolder("simbaseline.txt", "fishery.txt")
        Dim Data As CBaselineMixture = OpenBaseline("simbaseline.txt")
        Dim Control As New CGSISimulationControl(Data)
        Assert.True(Control.ReadFISHERYFile(Path.Combine(strFolder, "fishery.txt")))
        For i As Integer = 1 To 3
            ' Each bootstrap draws 50 fish in the proportions read from fishery.txt.
            Dim Boot As CBaselineMixture = Data.NewBaselineMixtureBootstrapped("RV", Control.FisheryProportionsControl, Data.SampleSizes, 50)
            Assert.Equal(1.0, Boot.MixtureProportionsSample.Sum(), 9)
            ' The RM and PARAMETRIC estimates must each sum to 1 within 6 places.
            Assert.Equal(1.0, Boot.MixtureEstimates_EM("RM").Sum(), 6)
            Assert.Equal(1.0, Boot.MixtureEstimates_EM("PARAMETRIC").Sum(), 6)
        Next
        File.WriteAllText(Path.Combine(strFolder, "fishery.txt"), "Bad fishery" & vbLf & "PopA" & vbTab & "0.5" & vbLf & "PopQ" & vbTab & "0.5" & vbLf & "PopC" & vbTab & "0" & vbLf)
        ' Result starts as True, so the assertion proves that the read itself returned False.
        Dim Result As Boolean = True
        ' The failed read shows a message, and Press("OK") answers it.
        WithAnswers(Sub() Result = Control.ReadFISHERYFile(Path.Combine(strFolder, "fishery.txt")), Press("OK"))
        Assert.False(Result)
        ' "half" cannot be parsed as a number, so this read must fail as well.
        File.WriteAllText(Path.Combine(strFolder, "fishery.txt"), "No number" & vbLf & "PopA" & vbTab & "0.5" & vbLf & "PopB" & vbTab & "half" & vbLf & "PopC" & vbTab & "0.5" & vbLf)
        WithAnswers(Sub() Result = Control.ReadFISHERYFile(Path.Combine(strFolder, "fishery.txt")), Press("OK"))
        Assert.False(Result)
        ' tenths whose floating-point sum falls just below 1
        File.WriteAllText(Path.Combine(strFolder, "fishery.txt"), "Tenths" & vbLf & "PopA" & vbTab & "0.7" & vbLf & "PopB" & vbTab & "0.2" & vbLf & "PopC" & vbTab & "0.1" & vbLf)
        ' No answers are passed here, so any message box fails the test. The read must accept 0.7
        ' + 0.2 + 0.1, which as doubles can come to 0.9999999999999999, without complaint.
        WithAnswers(Sub() Result = Control.ReadFISHERYFile(Path.Combine(strFolder, "fishery.txt")))
        Assert.True(Result)
    End Sub

End Class
