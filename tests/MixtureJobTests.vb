Imports ONCOR.Tests.TestSupport

''' <summary>
''' The jobs on a loaded baseline and mixture, joined as the main window's handlers join them. The
''' baseline has a population untyped at one locus.
''' </summary>
Public Class MixtureJobTests

    ''' <summary>
    ''' Reads the baseline, then the reporting groups, then the mixture; each step must succeed.
    ''' </summary>
    Private Shared Function BaselineMixtureGroups() As CBaselineMixture
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Assert.True(Data.ReadGroups(DataPath("groups.txt")))
        Assert.True(Data.OpenMixtureGENEPOP(DataPath("mixture.txt")))
        Return Data
    End Function

    <Fact>
    Public Sub MixtureProportionsOnly_PopulationAndGroupEstimatesSumToOne()
        Dim Data As CBaselineMixture = BaselineMixtureGroups()
        Dim Estimates() As Double = Data.MixtureEstimates_EM("RM")
        ' Group estimates sum the population estimates of each group's members.
        Dim Groups() As Double = Data.SumOverGroups(Estimates)
        Assert.Equal(1.0, Estimates.Sum(), 6)
        Assert.Equal(Estimates(0) + Estimates(1), Groups(0), 9) 'North holds PopA and PopB
        Assert.Equal(Estimates(2), Groups(1), 9)
        ' eight of the twelve fish were drawn from PopA's frequencies, four from PopC's
        Assert.True(Estimates(0) > 0.45, String.Join(" ", Estimates))
        ' PopC is untyped at Ots4 (alleles 200, 204, 208, 212). Its PopC-like mixture fish carry
        ' 208, which PopA rarely has, and PopA's carry 200.
        Assert.True(Data.AlleleFrequenciesEstimated(2, 3, 2) > Data.AlleleFrequenciesEstimated(2, 3, 0))
        ' Those frequencies score PopC at Ots4: doubled, they make fish01's (200/212) probability
        ' under PopC four times as large, and leave PopA's alone.
        Dim Before(,) As Double = Data.ProbabilityMultilocusGenotypesFromBaseline("RM")
        ' Doubling all four PopC frequencies at Ots4 touches no other population or locus.
        For a As Integer = 0 To Data.NAlleles(3) - 1
            Data.AlleleFrequenciesEstimated(2, 3, a) *= 2
        Next
        Dim After(,) As Double = Data.ProbabilityMultilocusGenotypesFromBaseline("RM")
        ' Fish 0 is heterozygous 200/212, so its Ots4 term holds the product of two frequencies;
        ' doubling each multiplies it by 2 × 2 = 4.
        Assert.Equal(4.0, After(0, 2) / Before(0, 2), 9)
        ' Exact equality: PopA's frequencies were not changed, so its probability must be the same
        ' number.
        Assert.Equal(Before(0, 0), After(0, 0))
    End Sub

    <Fact>
    Public Sub MixtureProportions_TypedBaselineByConditionalGradientAsByEM()
        Dim Data As CBaselineMixture = OpenBaseline("simbaseline.txt")
        Assert.True(Data.OpenMixtureGENEPOP(DataPath("mixture.txt")))
        ' On a baseline with no untyped population, the conditional-gradient estimates should
        ' match EM to two decimals.
        Dim Estimates() As Double = MixtureAnalysis_EstimateMixtureProportions(Data)
        Dim EM() As Double = Data.MixtureEstimates_EM("RM")
        For j As Integer = 0 To Data.NPops - 1
            Assert.Equal(EM(j), Estimates(j), 2)
        Next
    End Sub

    <Fact>
    Public Sub ReadGroups_GroupsInFileOrderAndUnknownPopulationRefused()
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Assert.True(Data.ReadGroups(DataPath("groups.txt")))
        ' Groups keep the order they first appear in the file, and GroupIndexOfPops gives each
        ' population's group in baseline order.
        Assert.Equal({"North", "South"}, Data.GroupIDs)
        Assert.Equal({0, 0, 1}, Data.GroupIndexOfPops)
        Assert.Equal("North:" & vbTab & "PopA, PopB" & Environment.NewLine & "South:" & vbTab & "PopC", Data.GroupsToString())
        ' groups of unequal size: PopsInGroups is (group, member)
        Dim InGroup(,) As Boolean = Data.PopInGroup()
        ' InGroup is indexed (population, group): PopB is in North, PopC is in South and not in
        ' North.
        Assert.True(InGroup(1, 0) AndAlso InGroup(2, 1) AndAlso Not InGroup(2, 0))

        Dim strFolder As String = TempFolder("groups.txt")
        Dim strPath As String = Path.Combine(strFolder, "groups.txt")
        ' PopZ is not a baseline population, so the changed file is refused.
        File.WriteAllText(strPath, File.ReadAllText(strPath).Replace("PopC", "PopZ"))
        Dim Result As Boolean = True
        WithAnswers(Sub() Result = Data.ReadGroups(strPath), Press("OK"))
        Assert.False(Result)
    End Sub

    <Fact>
    Public Sub BootstrapCIs_ResampledBaselinesKeepTheirSampleSizes()
        Dim Data As CBaselineMixture = BaselineMixtureGroups()
        Dim Estimate As Double = Data.MixtureEstimates_EM("RM")(0)
        Dim Boots As New List(Of Double)
        For b As Integer = 1 To 20
            Dim Boot As CBaselineMixture = Data.BootstrappedBaselineMixture_ForCIs()
            For i As Integer = 0 To Data.NPops - 1
                For k As Integer = 0 To Data.NLoci - 1
                    Dim Copies As Integer = Enumerable.Range(0, Data.NAlleles(k)).Sum(Function(a) Boot.AlleleCounts(i, k, a))
                    ' Every resampled copy must land on an allele: the counts at a locus sum to
                    ' that resample's own sample size.
                    Assert.Equal(Boot.SampleSizes(i, k), Copies)
                Next
            Next
            Boots.Add(Boot.MixtureEstimates_EM("RM")(0))
        Next
        Boots.Sort()
        ' With 20 values, CInt(0.025 × 20) = CInt(0.5) rounds to even, 0, and CInt(0.975 × 20 − 1)
        ' = CInt(18.5) gives 18, so the estimate must lie between the smallest and the 19th
        ' bootstrap value.
        Assert.InRange(Estimate, Boots(CInt(0.025 * 20)), Boots(CInt(0.975 * 20 - 1)))
    End Sub

    <Fact>
    Public Sub AssignIndividuals_SortedByBestEstimateKeepsFileOrderWithin()
        Dim Data As CBaselineMixture = BaselineMixtureGroups()
        Dim Estimates() As Double = Data.MixtureEstimates_EM("RM")
        Dim Pops(,), Groups(,) As Integer
        Dim PopProbs(,), GroupProbs(,) As Double
        ' The four arrays are filled ByRef: for each mixture fish, populations and groups ranked
        ' by probability, with those probabilities.
        Data.OriginsEstimate_SortedProbs(Pops, PopProbs, Groups, GroupProbs, Estimates, "RM")
        Dim Best(Data.NMixture - 1), Order(Data.NMixture - 1) As Integer
        For i As Integer = 0 To Data.NMixture - 1
            Assert.Equal(1.0, Enumerable.Range(0, Data.NPops).Sum(Function(j) PopProbs(i, j)), 9)
            ' Column 0 holds the most likely population, and probabilities never rise along a row.
            Assert.True(PopProbs(i, 0) >= PopProbs(i, 1) AndAlso PopProbs(i, 1) >= PopProbs(i, 2))
            Assert.Equal(1.0, GroupProbs(i, 0) + GroupProbs(i, 1), 9)
            Assert.True(GroupProbs(i, 0) >= GroupProbs(i, 1))
            Best(i) = Pops(i, 0)
            Order(i) = i
        Next
        ' LINQ OrderBy is stable, so fish with the same best population stay in file order;
        ' ParallelBubbleSort swaps only on a strict greater-than, so it must give the same order.
        Dim Expected() As Integer = Enumerable.Range(0, Data.NMixture).OrderBy(Function(i) Best(i)).ToArray()
        kalinowski_library.Sorting.ParallelBubbleSort(Order, Best)
        Assert.Equal(Expected, Order)
    End Sub

    <Fact>
    Public Sub LeaveOneOut_CountsEveryFullyTypedFish()
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Dim Counts(,) As Integer = Data.LeaveOneOutAssignmentTest()
        Dim RowSum = Function(i As Integer) Enumerable.Range(0, 3).Sum(Function(j) Counts(i, j))
        ' Each row sums the tested fish of one baseline population: all 20 of PopA, 19 of PopB
        ' since its fourth fish is untyped at Ots2, and none of PopC, untyped at Ots4.
        Assert.Equal({20, 19, 0}, {RowSum(0), RowSum(1), RowSum(2)})
        ' More than half of PopA's and PopB's fish should come back to their own population.
        Assert.True(Counts(0, 0) > 10 AndAlso Counts(1, 1) > 10)
    End Sub

End Class
