Imports ONCOR.Tests.TestSupport

Public Class BaselineReadingTests

    <Fact>
    Public Sub OpenBaseline_CountsSizesAndFrequencies()
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Assert.Equal({"PopA", "PopB", "PopC"}, Data.PopIDs)
        Assert.Equal({"Ots1", "Ots2", "Ots3", "Ots4"}, Data.LocusIDs)
        Assert.Equal(20, Data.NIndsPerPop(1))
        ' PopB's fourth fish is untyped at Ots2; PopC is untyped at Ots4
        Assert.Equal(38, Data.SampleSizes(1, 1))
        ' All 20 PopB fish are typed at Ots1, giving 20 × 2 = 40 gene copies; at Ots2 one fewer
        ' fish gives 38.
        Assert.Equal(40, Data.SampleSizes(1, 0))
        ' A sample size of 0 is what flags missing data, so PopC at Ots4 is flagged and PopB at
        ' Ots2 is not.
        Assert.Equal(0, Data.SampleSizes(2, 3))
        Assert.True(Data.DataMissing(2, 3))
        Assert.False(Data.DataMissing(1, 1))
        ' Indexes are (pop, fish, locus, copy), and a missing allele is stored as -1.
        Assert.Equal(-1, Data.Genotypes(1, 3, 1, 0))
        For i As Integer = 0 To 2
            ' Ots4 is left out: PopC has no copies there, so its frequencies stay 0 and would not
            ' sum to 1.
            For k As Integer = 0 To 2
                Dim Sum As Integer = 0, FreqSum As Double = 0
                For a As Integer = 0 To Data.NAlleles(k) - 1
                    Sum += Data.AlleleCounts(i, k, a)
                    FreqSum += Data.AlleleFrequencies(i, k, a)
                Next
                Assert.Equal(Data.SampleSizes(i, k), Sum)
                Assert.Equal(1.0, FreqSum, 9)
            Next
        Next
        ' the first fish is "PopA, 112112 152140 ...": allele 152 counts once for it at Ots2
        Dim a152 As Integer = Enumerable.Range(0, Data.NAlleles(1)).First(Function(a) Data.AlleleIDs(1, a) = 152)
        ' Genotypes hold allele indexes, not codes, so the first copy must store the index found
        ' for 152.
        Assert.Equal(a152, Data.Genotypes(0, 0, 1, 0))
        Assert.Contains("PopA", Data.GenotypesToString())
    End Sub

    <Fact>
    Public Sub ReadGENEPOPFile_TwoDigitAllelesAndFilesThatAreNotGenepop()
        Dim strFolder As String = TempFolder()
        Dim strTwoDigit As String = Path.Combine(strFolder, "two.txt")
        ' L1 reads 01/02 and 00/00, so only fish X 1 counts, giving 2 copies. L2 reads 03/03 and
        ' 03/04, giving 4 copies, three of them code 3, which is index 0 as the first code seen.
        File.WriteAllText(strTwoDigit, "Two digit" & vbLf & "L1, L2" & vbLf & "pop" & vbLf & "X 1 , 0102 0303" & vbLf & "X 2 , 0000 0304" & vbLf)
        Dim Data As New CBaselineMixture
        Assert.True(Data.ReadGENEPOPFile(strTwoDigit))
        Assert.Equal("X", Data.PopIDs(0))
        Assert.Equal({1, 2}, {Data.AlleleIDs(0, 0), Data.AlleleIDs(0, 1)})
        Assert.Equal(2, Data.SampleSizes(0, 0))
        Assert.Equal(4, Data.SampleSizes(0, 1))
        Assert.Equal(3, Data.AlleleCounts(0, 1, 0))

        Dim strNotGenepop As String = Path.Combine(strFolder, "groups.txt")
        ' No line is just Pop, so no sample is found and the file is refused, as is a file that
        ' does not exist.
        File.WriteAllText(strNotGenepop, "Reporting groups" & vbLf & "PopA" & vbTab & "North" & vbLf)
        Assert.False(New CBaselineMixture().ReadGENEPOPFile(strNotGenepop))
        Assert.False(New CBaselineMixture().ReadGENEPOPFile(Path.Combine(strFolder, "none.txt")))
    End Sub

    <Fact>
    Public Sub OpenMixture_AddsMixtureOnlyAlleleAndRenumbersBoth()
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Dim Before As Integer = Data.AlleleIDs(0, Data.Genotypes(0, 0, 0, 0))
        Assert.True(Data.OpenMixtureGENEPOP(DataPath("mixture.txt")))
        Assert.Equal(12, Data.NMixture)
        ' Ots1 codes come back ascending with 128 added, and the baseline genotype indexes are
        ' renumbered with them, so the code taken before still matches.
        Assert.Equal({112, 116, 120, 124, 128}, Enumerable.Range(0, Data.NAlleles(0)).Select(Function(a) Data.AlleleIDs(0, a)).ToArray())
        Assert.Equal(Before, Data.AlleleIDs(0, Data.Genotypes(0, 0, 0, 0)))
        ' fish06 is 128/112 at Ots1; 128 has no copy in the baseline and is flagged with "#"
        Assert.Equal(128, Data.AlleleIDs(0, Data.MixtureGenotypes(5, 0, 0)))
        ' Index 4 is 128: mixture fish add nothing to the baseline counts or sample sizes.
        Assert.Equal(0, Data.AlleleCountsGlobal(0, 4))
        Assert.Equal(40, Data.SampleSizes(0, 0))
        Assert.Contains("#128", Data.MixtureGenotypesToString())
    End Sub

    <Fact>
    Public Sub OpenMixture_WithOtherLociIsRefused()
        Dim strFolder As String = TempFolder("mixture.txt")
        Dim strPath As String = Path.Combine(strFolder, "mixture.txt")
        ' Renaming Ots3 to Omy7 makes the mixture's loci differ from the baseline's; Result starts
        ' True so that only a returned False passes.
        File.WriteAllText(strPath, File.ReadAllText(strPath).Replace("Ots3", "Omy7"))
        Dim Data As CBaselineMixture = OpenBaseline("baseline.txt")
        Dim Result As Boolean = True
        WithAnswers(Sub() Result = Data.OpenMixtureGENEPOP(strPath), Press("OK"))
        Assert.False(Result)
    End Sub

End Class
