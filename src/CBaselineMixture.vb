Option Explicit On

Imports kalinowski_library
Public Class CBaselineMixture
    Inherits CGenotypesInSamples

    Public NGroups As Integer 'the number of groups of populations (used primarily for simulations)
    Public NPopsPerReportingUnit() As Integer 'the number of populations in each reporting unit
    Public GroupIDs() As String 'the ID names of each group of populations
    Private mMaxLengthPopRUID As Integer
    ''' <summary>
    ''' Indexed (group, member), with unused member slots holding -1 after ReadGroups.
    ''' </summary>
    Public PopsInGroups(,) As Integer 'the indices of the populations that comprise each group
    Public GroupIndexOfPops() As Integer 'the index of the group of each population. Values range from 0 to n-1 where n is the number of groups
    Public UseLocus() As Boolean 'boolean indicating whether to use that locus in the computations
    Public UsePop() As Boolean 'boolean indicating whether to use that pop in the mixture analyses
    Public MixtureProportionsParametric() As Double 'parametric simulated mixture proportions of the populations in the baseline
    Public MixtureProportionsSample() As Double 'the proportions of simulated fish from each population in the simulated mixture
    Public AlleleFrequenciesEstimated(,,) As Double
    Public strFisheryID As String   'the name of the fishery
    Public NMixture As Integer    'the number of genotypes in the mixture
    Public MixtureID As String    'the name of the mixture file
    Public MixtureFile As String 'the path of the mixture file
    Private mMixtureGenotypes(,,) As Integer
    ''' <summary>
    ''' The ANDERSON key needs this to remove a fish from the population it was simulated from.
    ''' </summary>
    Public IndOrigins() As Integer    'the sample number from which each simulated fish comes from
    Public MixtureIDs() As String
    Private mAlleleFrequencies_NonZero(,,) As Double
    Dim mAlleleFrequencies_ReducedVar(,,) As Double
    Public AlleleFrequenciesParametric(,,) As Double    'parametric allele frequencies of the populations in the baseline

    Public ReadOnly Property AlleleFrequencies_NonZero() As Double(,,)

        'returns allele frequencies where the number of alleles is typically 1 more than the sample size
        'in that way the individual is counted as having one copy of every allele. Used when there 
        'are null alleles, allele dropouts, and missing values in the data.

        Get
            Dim i As Integer, j As Integer, k As Integer, lngAlleleCount As Integer, m As Integer
            Dim lngSampleSize As Integer
            ' The table is built only on the first read and reused afterwards, so it reflects the
            ' counts as they were at that moment.
            If mAlleleFrequencies_NonZero Is Nothing Then

                ReDim mAlleleFrequencies_NonZero(NPops - 1, NLoci - 1, MaxNAlleles - 1)
                For i = 0 To NPops - 1
                    For j = 0 To NLoci - 1
                        lngSampleSize = SampleSizes(i, j)
                        k = Me.NAlleles(j)

                        For m = 0 To NAlleles(j) - 1
                            lngAlleleCount = Me.AlleleCounts(i, j, m)
                            ' Adding 1/k to each of the k counts adds one gene copy in total. When
                            ' the counts add up to the sample size, the frequencies at a locus
                            ' still sum to 1 and none is zero. Example: a count of 3 of n = 20
                            ' with k = 4 alleles gives 3.25 / 21 = 0.1548, and an unseen allele
                            ' gets 0.25 / 21 = 0.0119.
                            mAlleleFrequencies_NonZero(i, j, m) = (lngAlleleCount + (1 / k)) / (lngSampleSize + 1) 'uses the count plus 1 divided by the number of alleles
                        Next m
                    Next j
                Next i

            End If
            ' Callers receive the cached array itself, so writing into it changes what every later
            ' read returns.
            AlleleFrequencies_NonZero = mAlleleFrequencies_NonZero
        End Get
    End Property


    ''' <summary>
    ''' Each population's frequency is pulled toward the mean over populations. The pull is complete
    ''' when the squared distance to the mean is smaller than the sampling variance. Otherwise the
    ''' squared distance left over equals their difference. The table is built on the first read and
    ''' kept afterwards.
    ''' </summary>
    Public ReadOnly Property AlleleFrequencies_ReducedVar() As Double(,,)

        'returns allele frequencies that are moved toward the mean frequency over all populations
        'by the amount that the sampling variance allows

        Get
            Dim pbar As Double, phat As Double, thetahat As Double
            Dim v1 As Double, v2 As Double
            Dim p0 As Double, ptot As Double
            Dim i As Integer, j As Integer, a As Integer

            If mAlleleFrequencies_ReducedVar Is Nothing Then
                ReDim mAlleleFrequencies_ReducedVar(NPops - 1, NLoci - 1, MaxNAlleles - 1)

                'rmin is the amount of variance added to the frequency variance to make the variance usable
                'in the denominator of the weights. The variance of q is pq/n, so we take the max value
                'of this with close sample size. This formula is (1 - 1/P)*pq/n
                'We also use this variance of the reduced frequency when the allele frequency is 0.

                'here the reduced variance method is applied to each population separately

                For a = 0 To NLoci - 1 'over all loci 
                    For j = 0 To NAlleles(a) - 1 'for all alleles

                        thetahat = 0
                        For i = 0 To NPops - 1 'for all populations estimate theta (parameter 1)

                            thetahat = thetahat + AlleleFrequencies(i, a, j)
                        Next i

                        ' pbar is the unweighted mean over populations, so each population counts
                        ' equally whatever its sample size.
                        pbar = thetahat / NPops
                        For i = 0 To NPops - 1 'for all pops estimate the new frequency

                            'first the variance from the replacement matrix is calculated
                            p0 = mAlleleFrequencies(i, a, j)
                            ' v1 is the squared distance from the mean. v2 is p(1 - p)/n scaled by
                            ' (1 - 1/NPops); e.g. p0 = 0.3, n = 100 and NPops = 5 give 0.8 * 0.21
                            ' / 100 = 0.00168.
                            v1 = Math.Pow(p0 - pbar, 2)

                            'then the sampling variance is calculated
                            If p0 > 0 Then v2 = (1 - (1 / NPops)) * p0 * (1 - p0) / mSampleSizes(i, a)

                            If p0 = 0 Then  'if the frequency was zero then we use a small substitute frequency

                                'sometimes there were no alleles of a given type in the sample
                                Dim rmin As Double = Math.Log(2) / mSampleSizes(i, a)
                                v2 = (1 - (1 / NPops)) * rmin * (1 - rmin) / mSampleSizes(i, a)

                            End If

                            'the variance from the replacement matrix is compared to the sampling variance
                            'if v1 < v2 then phat = theta (described above as pbar)
                            'if v1 > v2 then the value is moved toward theta until v1 = v2, but is not allowed to cross theta

                            If v1 < v2 Then
                                ' Worked case: p0 = 0.30 and pbar = 0.20 give v1 = 0.01. With v2 =
                                ' 0.0036 the remaining distance is Sqrt(0.0064) = 0.08, so phat =
                                ' 0.28. With v2 >= 0.01, phat would be 0.20.
                                phat = pbar
                            ElseIf p0 < pbar Then
                                phat = pbar - Math.Sqrt(v1 - v2)

                                ' These checks raise error 9999 if phat falls outside the interval
                                ' between p0 and pbar. With v2 >= 0 the square-root step stays
                                ' inside that interval.
                                If phat > pbar Then Err.Raise(9999)
                                If phat < p0 Then Err.Raise(9999)
                            Else
                                phat = pbar + Math.Sqrt(v1 - v2)
                                If phat > p0 Then Err.Raise(9999)

                            End If
                            ' A pull of more than 0.1 in either direction raises error 9999.
                            If Math.Abs(p0 - phat) > 0.1 Then Err.Raise(9999)

                            mAlleleFrequencies_ReducedVar(i, a, j) = phat

                        Next i 'next population
                    Next j 'next allele
                Next a


                'standardize so the frequencies at each locus sum to 1
                For i = 0 To NPops - 1
                    ' The shifts are made allele by allele, so a locus no longer sums to 1, and
                    ' dividing by the total restores that. Example: 0.28, 0.45 and 0.22 sum to
                    ' 0.95 and become 0.2947, 0.4737 and 0.2316.
                    For a = 0 To NLoci - 1
                        ptot = 0
                        For j = 0 To NAlleles(a) - 1
                            ptot = ptot + mAlleleFrequencies_ReducedVar(i, a, j)
                        Next j
                        For j = 0 To NAlleles(a) - 1
                            mAlleleFrequencies_ReducedVar(i, a, j) = mAlleleFrequencies_ReducedVar(i, a, j) / ptot
                        Next j
                    Next a
                Next i

            End If
            AlleleFrequencies_ReducedVar = mAlleleFrequencies_ReducedVar
        End Get
    End Property


    ''' <summary>
    ''' Accepted keys are BASELINE, NONZERO and REDUCEDVARIANCE, and any other key raises error
    ''' 9999. A zero frequency prints as " - ", and population names are padded to the longest ID
    ''' plus 4.
    ''' </summary>
    Public Function AlleleFrequenciesToString(ByVal strWhichFrequencies As String) As String

        Dim i As Integer, j As Integer, k As Integer, MaxLengthPopID As Integer
        Dim strPar As String, strTemp As String
        Dim p As Double
        Dim a1Freq(,,) As Double
        AlleleFrequenciesToString = ""


        Select Case strWhichFrequencies
            Case "BASELINE"
                a1Freq = Me.AlleleFrequencies
            Case "NONZERO"
                a1Freq = Me.AlleleFrequencies_NonZero
            Case "REDUCEDVARIANCE"
                a1Freq = Me.AlleleFrequencies_ReducedVar
            Case Else
                Err.Raise(9999)
        End Select

        For i = 0 To Me.NPops - 1
            If Len(Me.PopIDs(i)) > MaxLengthPopID Then MaxLengthPopID = Len(Me.PopIDs(i))
        Next i
        For j = 0 To Me.NLoci - 1
            strTemp = ""
            strTemp = strTemp & "Locus: " & Me.LocusIDs(j) & vbNewLine
            strTemp = strTemp & " ".PadRight(MaxLengthPopID + 4) & vbTab

            For k = 0 To Me.NAlleles(j) - 1
                strTemp = strTemp & CStr(Me.AlleleIDs(j, k)).PadLeft(6) & vbTab
            Next k

            strTemp = strTemp & vbNewLine
            For i = 0 To Me.NPops - 1
                strTemp = strTemp & Me.PopIDs(i).PadRight(MaxLengthPopID + 4) & vbTab
                For k = 0 To Me.NAlleles(j) - 1
                    p = a1Freq(i, j, k)
                    If p > 0 Then
                        strPar = Format(p, "0.00000000")
                    Else
                        strPar = " - "
                    End If
                    strTemp = strTemp & strPar
                    If k < Me.NAlleles(j) - 1 Then strTemp = strTemp & vbTab
                Next k
                strTemp = strTemp & vbNewLine
            Next i
            If j < Me.NLoci - 1 Then strTemp = strTemp & vbNewLine
            AlleleFrequenciesToString = AlleleFrequenciesToString & strTemp
        Next j

        AlleleFrequenciesToString = AlleleFrequenciesToString & vbNewLine & vbNewLine

    End Function
    ''' <summary>
    ''' Fixed-width text, one line per fish. Each locus takes 11 characters: two 5-character alleles
    ''' around "/", or blanks when either allele is missing. An allele whose global baseline count
    ''' is 0 is flagged with "#" on its outer side, as in " #112/140  ".
    ''' </summary>
    Public Function MixtureGenotypesToString() As String

        Dim a As Integer, b As Integer, i As Integer, j As Integer, MaxLengthMixtureID As Integer
        Dim strAllele1 As String, strAllele2 As String
        Dim mAlleleCounts(,) As Integer = AlleleCountsGlobal
        Dim sb1 As New Text.StringBuilder

        If Me.MixtureGenotypes Is Nothing Then Err.Raise(9999) ' don't export anything unless the mixture object has been created

        For i = 0 To Me.NMixture - 1
            If Len(Me.MixtureIDs(i)) > MaxLengthMixtureID Then MaxLengthMixtureID = Len(Me.MixtureIDs(i))
        Next i

        For i = 0 To Me.NMixture - 1
            sb1.Append(Me.MixtureIDs(i).PadRight(MaxLengthMixtureID) & vbTab)
            For j = 0 To Me.NLoci - 1
                a = Me.MixtureGenotypes(i, j, 0)
                b = Me.MixtureGenotypes(i, j, 1)
                If a = -1 Or b = -1 Then
                    sb1.Append(Space(11))
                Else
                    If mAlleleCounts(j, a) = 0 Then
                        strAllele1 = "#" & CStr(Me.AlleleIDs(j, a))
                    Else
                        strAllele1 = " " & CStr(Me.AlleleIDs(j, a))
                    End If
                    strAllele1 = strAllele1.PadLeft(5)

                    If mAlleleCounts(j, b) = 0 Then
                        strAllele2 = CStr(Me.AlleleIDs(j, b)) & "#"
                    Else
                        strAllele2 = CStr(Me.AlleleIDs(j, b)) & " "
                    End If
                    strAllele2 = strAllele2.PadRight(5)
                    sb1.Append(strAllele1 & "/" & strAllele2)

                End If
            Next j
            ' No line break follows the last fish.
            If i < Me.NMixture - 1 Then sb1.AppendLine()
        Next i

        Return sb1.ToString

    End Function
    ''' <summary>
    ''' One line per fish in GENEPOP layout. Each ID is followed by a comma, then each locus is
    ''' written as two three-digit alleles. Shorter alleles are zero-padded and a missing allele is
    ''' "000", so alleles 12 and 105 give "012105". Alleles longer than three digits are written as
    ''' they are.
    ''' </summary>
    Public Function MixtureGenotypesGENEPOPToString() As String

        Dim a As Integer, b As Integer, i As Integer, j As Integer, MaxLengthMixtureID As Integer
        Dim strAllele1 As String, strAllele2 As String
        Dim strIndID As String
        Dim sb1 As New Text.StringBuilder

        If Me.MixtureGenotypes Is Nothing Then Err.Raise(9999) ' don't export anything unless the mixture object has been created

        For i = 0 To Me.NMixture - 1
            If Len(Me.MixtureIDs(i)) > MaxLengthMixtureID Then MaxLengthMixtureID = Len(Me.MixtureIDs(i))
        Next i

        For i = 0 To Me.NMixture - 1
            strIndID = Me.MixtureIDs(i) & ","
            sb1.Append(strIndID.PadRight(MaxLengthMixtureID + 2) & vbTab)
            For j = 0 To Me.NLoci - 1
                a = Me.MixtureGenotypes(i, j, 0)
                b = Me.MixtureGenotypes(i, j, 1)
                If a = -1 Then
                    strAllele1 = "000"
                Else
                    strAllele1 = CStr(Me.AlleleIDs(j, a))
                    If strAllele1.Length = 1 Then strAllele1 = "00" & strAllele1
                    If strAllele1.Length = 2 Then strAllele1 = "0" & strAllele1
                End If
                If b = -1 Then
                    strAllele2 = "000"
                Else
                    strAllele2 = CStr(Me.AlleleIDs(j, b))
                    If strAllele2.Length = 1 Then strAllele2 = "00" & strAllele2
                    If strAllele2.Length = 2 Then strAllele2 = "0" & strAllele2
                End If
                sb1.Append(strAllele1 & strAllele2)
                If j < Me.NLoci - 1 Then sb1.Append(vbTab)
            Next j
            If i < Me.NMixture - 1 Then sb1.AppendLine()
        Next i

        Return sb1.ToString

    End Function
    ''' <summary>
    ''' strWhichFrequencies is passed to ProbabilityMultilocusGenotypesFromBaseline and must be a
    ''' key it accepts. The result holds one proportion per baseline population.
    ''' </summary>
    Public Function MixtureEstimates_EM(ByVal strWhichFrequencies As String) As Double()

        'computes the EM estimates of the mixture proportions assuming the allele frequencies in the baselines are fixed

        Dim m(Me.NPops - 1) As Double, mNew(Me.NPops - 1) As Double
        Dim Px_m(,) As Double 'the probabilities of genotypes x given m
        Dim summ As Double
        Dim usum As Double
        Dim i As Integer, j As Integer, k As Integer
        Dim summj As Double
        Dim MultilocusGenotypeProbabilitiesInMixture(,) As Double
        Dim PercentComplete As Double

        'make an initial estimate of m

        For j = 0 To Me.NPops - 1
            ' Start from equal shares, e.g. 0.25 each for four populations. Every share must start
            ' above 0, because the update multiplies by m(j) and a share of 0 stays 0.
            m(j) = 1 / Me.NPops
        Next j

        'we need to calculate the probabilities of the multilocus genotypes given each of j pops
        'just do it once and return it to the variable Px_m

        If Me.DataMissing.Cast(Of Boolean).Contains(True) Then MixturesAnalysis_GEMProportions(Me) 'fills AlleleFrequenciesEstimated where DataMissing
        Px_m = Me.ProbabilityMultilocusGenotypesFromBaseline(strWhichFrequencies)

        Do

            ' Posteriors are recomputed from the current m at the start of every pass. Px_m
            ' depends only on the baseline frequencies, so it is built once before the loop.
            MultilocusGenotypeProbabilitiesInMixture = Me.ProbabilityMultilocusGenotypeInMixture(m, Px_m)

            Dim maxSum_OneIteration As Double = 0
            usum = 0
            For j = 0 To Me.NPops - 1
                mNew(j) = 0
                summj = 0
                For k = 0 To Me.NMixture - 1
                    'the new estimate of m[j] is based on the average of the probabilities
                    mNew(j) = mNew(j) + MultilocusGenotypeProbabilitiesInMixture(k, j)

                    'add them together to get the denominator of the new estimate
                    summ = 0
                    For b As Integer = 0 To Me.NPops - 1
                        summ = summ + m(b) * Px_m(k, b)
                    Next b

                    If summ > 0 Then summj = summj + Px_m(k, j) / summ
                Next k
                ' Each new m(j) is the mean over mixture fish of the posterior probability that
                ' the fish came from population j. When every fish has a nonzero total likelihood,
                ' each posterior row sums to 1, so the new proportions also sum to 1.
                mNew(j) = mNew(j) / Me.NMixture

                'sum the differences between the old and new m
                usum = usum + Math.Abs(mNew(j) - m(j))
                m(j) = mNew(j)
                If summj > maxSum_OneIteration Then maxSum_OneIteration = summj
            Next j

            ' The stopping rule rests on the fixed point of the update: once m stops changing, the
            ' sum over fish of Px_m(k, j) / sum_b m(b) Px_m(k, b) equals NMixture for every
            ' population with m(j) > 0. Exp(N - S) * 100 >= 99 holds when S <= N + 0.01005, so the
            ' loop ends once the largest such sum is within about 0.01 of NMixture. Example: N =
            ' 100 and S = 100.005 give Exp(-0.005) * 100 = 99.5, so iteration stops. The loop has
            ' no iteration limit.
            PercentComplete = Math.Exp(Me.NMixture - maxSum_OneIteration) * 100
            i = i + 1

        Loop Until PercentComplete >= 99
        Return mNew
    End Function
    Public Function ProbabilityMultilocusGenotypesFromBaseline(ByVal strWhichFrequencies As String) As Double(,)

        'Compute the multilocus genotype probabilities 
        'this function is now called just once per mixture
        'use the arguments to specify what kinds of frequencies are used in 
        'the computation.

        Dim a As Integer, b As Integer, i As Integer, j As Integer, k As Integer, NAll As Integer
        Dim lngC1 As Integer, lngC2 As Integer, lngSampleSize As Integer, dblGenotypeProb As Double
        Dim mProbMultiLocus(,) As Double
        ' An empty mixture raises error 9999 here, before the ReDim would be given an upper bound
        ' of -1.
        If Me.NMixture = 0 Then Err.Raise(9999)


        ReDim mProbMultiLocus(Me.NMixture - 1, Me.NPops - 1)


        Select Case strWhichFrequencies
            Case "BASELINE"
                'calculated allele frequencies from baseline, we'll use the existing 
            Case "RM", "RV", "ANDERSON", "PARAMETRIC"
            Case Else
                MsgBox(strWhichFrequencies & " is not recognized")
                Err.Raise(9999)
        End Select


        For i = 0 To Me.NMixture - 1
            For j = 0 To Me.NPops - 1
                ' The product over loci treats loci as independent. Later steps use only the
                ' ratios between populations for the same fish.
                mProbMultiLocus(i, j) = 1

                For k = 0 To Me.NLoci - 1
                    a = Me.MixtureGenotypes(i, k, 0)
                    b = Me.MixtureGenotypes(i, k, 1)

                    ' A locus where either allele is missing is skipped, which leaves the product
                    ' unchanged. Products are therefore comparable across populations for the same
                    ' fish, but not between fish typed at different numbers of loci.
                    If a <> -1 AndAlso b <> -1 Then
                        lngC1 = Me.AlleleCounts(j, k, a)
                        lngC2 = Me.AlleleCounts(j, k, b)

                        lngSampleSize = Me.SampleSizes(j, k)
                        NAll = Me.NAlleles(k)

                        'perform the analysis on the problem genotypes in a different manner using an
                        'averaged frequency


                        If Me.DataMissing(j, k) Then 'if the data at this locus and population are missing
                            If a = b Then
                                dblGenotypeProb = AlleleFrequenciesEstimated(j, k, a) ^ 2
                            Else
                                dblGenotypeProb = 2 * AlleleFrequenciesEstimated(j, k, a) * AlleleFrequenciesEstimated(j, k, b)
                            End If
                        Else

                            Select Case strWhichFrequencies

                                Case "PARAMETRIC" 'parametric baseline

                                    If a = b Then
                                        dblGenotypeProb = AlleleFrequenciesParametric(j, k, a) ^ 2
                                    Else
                                        dblGenotypeProb = 2 * AlleleFrequenciesParametric(j, k, a) * AlleleFrequenciesParametric(j, k, b)
                                    End If
                                Case "BASELINE" 'allele frequencies

                                    If a = b Then
                                        dblGenotypeProb = (lngC1 / lngSampleSize) ^ 2
                                    Else
                                        dblGenotypeProb = 2 * (lngC1 / lngSampleSize) * (lngC2 / lngSampleSize)

                                    End If
                                Case "RM"
                                    'Rannala and Mountain estimator: each allele count is augmented by 1 / (number of alleles)
                                    'and the probability of the second allele accounts for the first one drawn
                                    If a = b Then
                                        ' Example: c = 10, n = 40 and NAll = 5 give 11.2 * 10.2 /
                                        ' (41 * 42) = 0.0663 for the homozygote. A heterozygote
                                        ' with counts 10 and 6 gives 2 * 10.2 * 6.2 / 1722 =
                                        ' 0.0735.
                                        dblGenotypeProb = (lngC1 + (1 / NAll) + 1) * (lngC1 + (1 / NAll)) / ((lngSampleSize + 1) * (lngSampleSize + 2))
                                    Else
                                        dblGenotypeProb = 2 * (lngC1 + (1 / NAll)) * (lngC2 + (1 / NAll)) / ((lngSampleSize + 1) * (lngSampleSize + 2))
                                    End If
                                Case "RV" 'using the reduced variance frequencies

                                    If a = b Then
                                        dblGenotypeProb = AlleleFrequencies_ReducedVar(j, k, a) ^ 2
                                    Else
                                        dblGenotypeProb = 2 * AlleleFrequencies_ReducedVar(j, k, a) * AlleleFrequencies_ReducedVar(j, k, b)
                                    End If


                                Case "ANDERSON" 'remove the individual from its own population before computing the probability
                                    ' IndOrigins must hold an entry for every mixture fish. When
                                    ' the fish was simulated from this population, its two gene
                                    ' copies are removed before the Rannala and Mountain formula
                                    ' is applied. Example: a homozygote with c = 10 and n = 40 is
                                    ' scored with c = 8 and n = 38.
                                    If Me.IndOrigins(i) = j Then 'if the individual genotype comes from this pop
                                        If a = b Then
                                            lngC1 = lngC1 - 2
                                        Else
                                            lngC1 = lngC1 - 1
                                            lngC2 = lngC2 - 1
                                        End If
                                        lngSampleSize = lngSampleSize - 2
                                    End If
                                    If a = b Then
                                        dblGenotypeProb = (lngC1 + (1 / NAll) + 1) * (lngC1 + (1 / NAll)) / ((lngSampleSize + 1) * (lngSampleSize + 2))
                                    Else
                                        dblGenotypeProb = 2 * (lngC1 + (1 / NAll)) * (lngC2 + (1 / NAll)) / ((lngSampleSize + 1) * (lngSampleSize + 2))
                                    End If
                                    ' Removing the fish can drive a count below zero. A homozygote
                                    ' with c = 1 becomes -1, which with NAll = 5 gives 0.2 * -0.8
                                    ' < 0 and raises error 9999.
                                    If dblGenotypeProb < 0 Then Err.Raise(9999)
                            End Select

                        End If
                        mProbMultiLocus(i, j) = mProbMultiLocus(i, j) * dblGenotypeProb
                    End If
                Next k

            Next j

        Next i

        Return mProbMultiLocus

    End Function
    ''' <summary>
    ''' Returns, for fish i and population j, m(j)P(x_i|j) / sum_k m(k)P(x_i|k). Each row sums to 1,
    ''' except for a fish whose weighted probability is 0 in every population; that row is all
    ''' zeros. Example: P = 0.02 and 0.01 with m = 0.5 and 0.5 give 0.667 and 0.333. Neither
    ''' argument array is written to.
    ''' </summary>
    Public Function ProbabilityMultilocusGenotypeInMixture(ByRef m() As Double, ByRef ProbGenotypesFromBaseline(,) As Double) As Double(,)
        'calculate the probability that an individual from a mixture with proportions m() 
        'has a particular multilocus genotype 

        Dim i As Integer, j As Integer

        Dim probGenotypeInMixture(,) As Double
        ReDim probGenotypeInMixture(Me.NMixture - 1, Me.NPops - 1)
        Dim topsum As Double
        Dim bottomsum As Double
        For j = 0 To Me.NPops - 1
            For i = 0 To Me.NMixture - 1
                topsum = 0
                bottomsum = 0

                'need to calculate the probability that the multilocus genotype comes from 
                'this population.  

                ' topsum = P(genotype i from pop j|m)
                ' bottomsum = sum ( P(genotype i from pop k)m[k] )
                'pij = P(mp(i) = j|i,m)

                topsum = ProbGenotypesFromBaseline(i, j) * m(j)

                For k As Integer = 0 To Me.NPops - 1
                    bottomsum = bottomsum + ProbGenotypesFromBaseline(i, k) * m(k)
                Next k

                If bottomsum = 0 Then
                    probGenotypeInMixture(i, j) = 0
                Else
                    probGenotypeInMixture(i, j) = topsum / bottomsum
                End If
                ' A value outside [0, 1] raises error 9999, with this function's name as the
                ' message.
                If probGenotypeInMixture(i, j) > 1 Then Err.Raise(9999, , "Function: ProbabilityMultilocusGenotypeInMixture")
                If probGenotypeInMixture(i, j) < 0 Then Err.Raise(9999, , "Function: ProbabilityMultilocusGenotypeInMixture")
            Next i
        Next j



        Return probGenotypeInMixture

    End Function
    ''' <summary>
    ''' Every population has mmNInds fish typed at every locus, giving 2 * mmNInds gene copies.
    ''' Alleles are drawn uniformly from mmNa, so populations differ only by chance.
    ''' </summary>
    Function NewBaseline_NoStructureEquiFrequentAlleles(ByVal mmNPops As Integer, ByVal mmNInds As Integer, ByVal mmNLoci As Integer, ByVal mmNa As Integer) As CBaselineMixture

        'returns a new baseline with random genotypes drawn from equally frequent alleles
        NewBaseline_NoStructureEquiFrequentAlleles = New CBaselineMixture

        Dim a1 As Integer, a2 As Integer, i As Integer, j As Integer, k As Integer
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mGenotypes(mmNPops - 1, mmNInds - 1, mmNLoci - 1, 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mNAlleles(mmNLoci - 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mAlleleIDs(mmNLoci - 1, mmNa - 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mAlleleFrequencies(mmNPops - 1, mmNLoci - 1, mmNa - 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mAlleleCounts(mmNPops - 1, mmNLoci - 1, mmNa - 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mSampleSizes(mmNPops - 1, mmNLoci - 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mIndIDs(mmNPops - 1, mmNInds - 1)
        ReDim NewBaseline_NoStructureEquiFrequentAlleles.mLocusIDs(mmNLoci - 1)

        'fill in 
        For j = 0 To mmNPops - 1
            For i = 0 To mmNInds - 1
                NewBaseline_NoStructureEquiFrequentAlleles.mIndIDs(j, i) = "Ind" & CStr(i + 1)
            Next i
        Next j
        For k = 0 To mmNLoci - 1
            NewBaseline_NoStructureEquiFrequentAlleles.mLocusIDs(k) = "Locus" & CStr(k + 1)
        Next k

        For k = 0 To mmNLoci - 1
            NewBaseline_NoStructureEquiFrequentAlleles.NAlleles(k) = mmNa
        Next k
        NewBaseline_NoStructureEquiFrequentAlleles.mMaxNAlleles = mmNa

        For k = 0 To mmNLoci - 1
            For j = 0 To mmNa - 1
                NewBaseline_NoStructureEquiFrequentAlleles.mAlleleIDs(k, j) = j
            Next j
        Next k

        For j = 0 To mmNPops - 1
            For k = 0 To mmNLoci - 1
                NewBaseline_NoStructureEquiFrequentAlleles.mSampleSizes(j, k) = 2 * mmNInds
            Next k
        Next j
        For j = 0 To mmNPops - 1
            For i = 0 To mmNInds - 1
                For k = 0 To mmNLoci - 1
                    'draw both alleles at random
                    a1 = kalinowski_library.RandomNumbers.RandomInteger(0, mmNa - 1)
                    a2 = kalinowski_library.RandomNumbers.RandomInteger(0, mmNa - 1)
                    NewBaseline_NoStructureEquiFrequentAlleles.mGenotypes(j, i, k, 0) = a1
                    NewBaseline_NoStructureEquiFrequentAlleles.mGenotypes(j, i, k, 1) = a2

                    With NewBaseline_NoStructureEquiFrequentAlleles
                        .mAlleleCounts(j, k, a1) = .mAlleleCounts(j, k, a1) + 1
                        .mAlleleCounts(j, k, a2) = .mAlleleCounts(j, k, a2) + 1
                    End With

                Next k
            Next i
        Next j
        For j = 0 To mmNPops - 1
            For k = 0 To mmNLoci - 1
                For i = 0 To mmNa - 1
                    ' Frequency is count / (2 * mmNInds), so 27 copies out of 100 gives 0.27.
                    NewBaseline_NoStructureEquiFrequentAlleles.mAlleleFrequencies(j, k, i) = NewBaseline_NoStructureEquiFrequentAlleles.mAlleleCounts(j, k, i) / (2 * mmNInds)
                Next i
            Next k
        Next j

        NewBaseline_NoStructureEquiFrequentAlleles.mNLoci = mmNLoci
        NewBaseline_NoStructureEquiFrequentAlleles.mNPops = mmNPops

    End Function

    ''' <summary>
    ''' MixtureProportionsFisheryBoot holds either proportions summing to 1 or whole-number counts.
    ''' With proportions, origins are drawn at random for NMixtureBoot fish. With counts, the
    ''' mixture holds exactly those fish. SampleSizesBoot gives the number of gene copies drawn per
    ''' population and locus for BASELINE and RV. Keys other than those in the first Select raise
    ''' error 9999.
    ''' </summary>
    Public Function NewBaselineMixtureBootstrapped(ByVal strWhichMethod As String, _
                 ByRef MixtureProportionsFisheryBoot() As Double, ByRef SampleSizesBoot(,) As Integer, _
                 Optional ByVal NMixtureBoot As Integer = 0) As CBaselineMixture

        'creates a new bootstrapped mixture to allow resampling of data

        '   1 - calculate the mixture proportions for the bootstrapped mixture file
        '   2 - calculate the allele frequencies in each of the populations of the baseline
        '   3 - for each individual in the bootstrapped mixture file
        '           a - randomly choose the index of the origin base population
        '           b - for each locus, randomly select the genotype

        Dim m As Integer, g As Integer, h As Integer, k As Integer, i As Integer, l As Integer
        Dim b As Integer
        'generate the sample sizes for the baseline populations and loci
        Dim BootstrappedAlleleCountsBaseline(,,) As Integer
        Dim BootstrappedAlleleFrequenciesBaseline(,,) As Double
        Dim lngNALoc As Integer
        Dim dblp As Double
        Dim MixtureProportionsSample() As Double
        Dim a As Integer
        Dim dblP2 As Double
        Dim IndMixtureCounts() As Integer
        Dim dblSum As Double
        Dim OriginPops() As Integer
        Dim NAllelesAtLocus As Integer
        Dim SampleSizeAtLocus As Integer
        Dim MixtureGenotypes(,,) As Integer
        Dim MixtureIDs() As String
        Dim tempRand1 As Double            'holds temporary random doubles
        Dim lngCount As Integer     'holds allele counts

        'this routine creates a set of bootstrapped genotypes for the baseline

        Dim FreqBaseline(,,) As Double
        'define the allele frequency arrays for the baseline populations for each bootstrapped sample
        ReDim BootstrappedAlleleCountsBaseline(mNPops - 1, mNLoci - 1, mMaxNAlleles - 1)
        ReDim BootstrappedAlleleFrequenciesBaseline(mNPops - 1, mNLoci - 1, mMaxNAlleles - 1)


        ' With no size given, the size is the total of the values. Counts of 30 and 70 give 100
        ' fish, while proportions summing to 1 give a single fish.
        If NMixtureBoot = 0 Then
            'the simulated mixture size equals the sum of the bootstrapped mixture proportions
            NMixtureBoot = CInt(kalinowski_library.ArrayProcedures.Arrays_Sum(MixtureProportionsFisheryBoot))
        End If


        ReDim OriginPops(NMixtureBoot - 1)
        ReDim MixtureProportionsSample(mNPops - 1)

        '   1 - calculate the allele frequencies baselines or use the parametric estimates

        Select Case strWhichMethod
            Case "BASELINE"
                FreqBaseline = Me.AlleleFrequencies
            Case "RV"
                FreqBaseline = Me.AlleleFrequencies_ReducedVar
            Case "ANDERSON", "RM", "NONE"
            Case Else
                Err.Raise(9999)
        End Select

        Select Case strWhichMethod
            Case "ANDERSON", "NONE"
                For g = 0 To mNPops - 1 'loop over all pops in baseline mixture 
                    For k = 0 To mNLoci - 1 'loop over all loci
                        For i = 0 To mNAlleles(k) - 1 'loop over all alleles
                            BootstrappedAlleleCountsBaseline(g, k, i) = Me.mAlleleCounts(g, k, i)
                        Next i
                    Next k
                Next g
            Case "RM"

                For g = 0 To mNPops - 1
                    For k = 0 To mNLoci - 1

                        lngNALoc = Me.NAlleles(k)
                        SampleSizeAtLocus = Me.SampleSizes(g, k)

                        ' Gene counts come from diploid fish, so an odd sample size at a locus
                        ' raises error 9999.
                        If Int(SampleSizeAtLocus / 2) <> (SampleSizeAtLocus / 2) Then Err.Raise(9999)

                        'loop over the number of simulated diploid fish to add to the sample
                        For h = 1 To CInt(Me.SampleSizes(g, k) / 2)

                            'select the first allele randomly in proportion to
                            'the observed allele frequencies in the population, (n + 1/a) / (N + 1)
                            dblSum = 0
                            tempRand1 = kalinowski_library.RandomNumbers.RandomDouble

                            For a = 0 To lngNALoc - 1
                                lngCount = Me.AlleleCounts(g, k, a)
                                ' The first-allele weights (c + 1/a)/(N + 1) add up to 1 over the
                                ' a alleles when the counts add up to N. Example: a = 4, N = 20
                                ' and c = 5 give 5.25 / 21 = 0.25.
                                dblSum = dblSum + (lngCount + (1 / lngNALoc)) / (SampleSizeAtLocus + 1)
                                If dblSum >= tempRand1 Then
                                    Exit For
                                End If
                            Next a

                            'select a second allele by recalculating the frequencies with the first allele added to the sample


                            dblSum = 0
                            tempRand1 = kalinowski_library.RandomNumbers.RandomDouble
                            For b = 0 To lngNALoc - 1

                                lngCount = Me.AlleleCounts(g, k, b)

                                ' The second draw treats the first allele as already added to the
                                ' sample. Its weight becomes (c + 1/a + 1)/(N + 2), which keeps
                                ' the total at 1. Example: c = 5, a = 4 and N = 20 give 6.25 / 22
                                ' = 0.284 for a repeat.
                                If b = a Then 'if the allele is the first one selected 
                                    dblSum = dblSum + (lngCount + (1 / lngNALoc) + 1) / (SampleSizeAtLocus + 2)
                                Else
                                    dblSum = dblSum + (lngCount + (1 / lngNALoc)) / (SampleSizeAtLocus + 2)

                                End If
                                If dblSum >= tempRand1 Then
                                    Exit For
                                End If
                            Next b
                            'we now have two alleles chosen a and b
                            'add them to the bootstrap sample allele count matrix
                            BootstrappedAlleleCountsBaseline(g, k, a) = BootstrappedAlleleCountsBaseline(g, k, a) + 1
                            BootstrappedAlleleCountsBaseline(g, k, b) = BootstrappedAlleleCountsBaseline(g, k, b) + 1

                        Next h


                    Next k
                Next g

            ' BASELINE and RV draw SampleSizesBoot(g, k) independent gene copies from
            ' FreqBaseline, so the new counts scatter multinomially around those frequencies.
            Case Else 'use either the baselines or the reduced variance estimates
                'just generate new allele counts according to the allele frequencies in the baseline
                'according to the appropriate sample size for that population at that locus
                For g = 0 To Me.NPops - 1
                    For k = 0 To Me.NLoci - 1

                        'do it the long way, discrete gametes

                        For h = 0 To SampleSizesBoot(g, k) - 1 'for replicate gametes (1 allele)

                            'How to choose the allele:
                            ' Generate random double
                            ' Start with the first allele and add the frequencies
                            ' until the random number is exceeded. That is the one selected
                            dblSum = 0
                            ' Alleles are taken in index order, and the first whose running total
                            ' reaches the random number is chosen. Example: frequencies 0.5, 0.3
                            ' and 0.2 with a random value of 0.65 choose allele 1.
                            tempRand1 = kalinowski_library.RandomNumbers.RandomDouble()
                            For a = 0 To Me.NAlleles(k) - 1
                                dblSum = dblSum + FreqBaseline(g, k, a)
                                If dblSum >= tempRand1 Then
                                    Exit For
                                End If
                            Next a

                            BootstrappedAlleleCountsBaseline(g, k, a) = BootstrappedAlleleCountsBaseline(g, k, a) + 1
                        Next h

                    Next k


                Next g

                'cycle through all the pops and loci and create the bootstrapped allele frequencies 
                'for the baseline populations

                For g = 0 To Me.NPops - 1
                    For k = 0 To Me.NLoci - 1
                        For a = 0 To Me.NAlleles(k) - 1
                            ' Dividing by the bootstrap sample size makes the frequencies match
                            ' the drawn counts rather than the original sample.
                            BootstrappedAlleleFrequenciesBaseline(g, k, a) = BootstrappedAlleleCountsBaseline(g, k, a) / SampleSizesBoot(g, k)
                        Next a
                    Next k
                Next g

        End Select


        dblSum = kalinowski_library.ArrayProcedures.Arrays_Sum(MixtureProportionsFisheryBoot)

        ' The total decides how the values are read. Below 0.9999 raises error 9999, above 1.0001
        ' the values are counts, and in between they are proportions.
        If dblSum < 0.9999 Then
            Err.Raise(9999)

        ElseIf dblSum > 1.0001 Then

            'in this case just put the proportions in a list of origins and define i equal to the number of 
            'mixture genotypes in the bootstrapped sample
            NMixtureBoot = CInt(dblSum)

            ' Counts are laid out in population order, so origins come out grouped by population.
            ' Counts of 2 and 3 give origins 0, 0, 1, 1, 1 and sample proportions 0.4 and 0.6.
            ' When a size is passed in, the counts must not add up to more than it, because
            ' OriginPops was sized from it.
            i = 0
            For g = 0 To Me.NPops - 1
                For k = 1 To CInt(MixtureProportionsFisheryBoot(g))
                    OriginPops(i) = g
                    i = i + 1
                Next k
                MixtureProportionsSample(g) = MixtureProportionsFisheryBoot(g) / NMixtureBoot
            Next g
        ElseIf dblSum <= 1.0001 Then

            'in this case, the mixture is created on the basis of the multinomial distribution of the proportions
            For k = 0 To NMixtureBoot - 1
                ' Each origin is an independent draw from the proportions, so the sample
                ' proportions differ from the given ones by multinomial chance.
                g = RandomNumbers.RandomNumberDistribution(MixtureProportionsFisheryBoot) 'randomly choose a number based on the distribution of mixture proportions
                OriginPops(k) = g
                MixtureProportionsSample(g) += 1
            Next k

            For g = 0 To Me.NPops - 1
                MixtureProportionsSample(g) = MixtureProportionsSample(g) / NMixtureBoot
            Next g
        End If

        'now give random genotypes to all the mixture file fish
        ReDim MixtureGenotypes(NMixtureBoot - 1, Me.NLoci - 1, 1)

        ReDim IndMixtureCounts(Me.NPops - 1)

        ReDim MixtureIDs(NMixtureBoot - 1)

        For l = 0 To NMixtureBoot - 1
            g = OriginPops(l)
            IndMixtureCounts(g) = IndMixtureCounts(g) + 1

            ' IDs are the population ID followed by "-" and a running number within that
            ' population, so the third fish from a population ends in "-3".
            MixtureIDs(l) = Me.PopIDs(g) & "-" & CStr(IndMixtureCounts(g))

            For k = 0 To Me.NLoci - 1


                If strWhichMethod = "ANDERSON" Or strWhichMethod = "NONE" Then

                    'for each mixture individual, first remove the allele from the sample before choosing
                    'the second allele

                    'first choose allele number one 
                    dblSum = 0
                    tempRand1 = kalinowski_library.RandomNumbers.RandomDouble()


                    ' ANDERSON and NONE draw both alleles from the observed counts without replacement.
                    ' Example: with 3 copies of allele a among 10, the first draw has 3/10 and a
                    ' repeat of a on the second draw has 2/9.
                    For a = 0 To Me.NAlleles(k) - 1
                        dblP = Me.AlleleCounts(g, k, a) / Me.SampleSizes(g, k)
                        dblSum = dblSum + dblP
                        If dblSum >= tempRand1 Then
                            Exit For
                        End If
                    Next a
                    ' The count is lowered by one while the second allele is drawn and raised
                    ' again afterwards. This prevents one gene copy from being drawn twice and
                    ' leaves the baseline counts as they were once this fish is done.
                    Me.AlleleCounts(g, k, a) = AlleleCounts(g, k, a) - 1


                    'choose allele number two
                    dblSum = 0
                    tempRand1 = kalinowski_library.RandomNumbers.RandomDouble()


                    For b = 0 To Me.NAlleles(k) - 1
                        dblP2 = Me.AlleleCounts(g, k, b) / (Me.SampleSizes(g, k) - 1) 'have to take into account sample depletion due to choosing the first allele
                        dblSum = dblSum + dblP2
                        If dblSum >= tempRand1 Then
                            Exit For
                        End If
                    Next b


                    'set the genotype
                    MixtureGenotypes(l, k, 0) = a
                    MixtureGenotypes(l, k, 1) = b

                    'the first allele is added back to account for its removal above
                    Me.AlleleCounts(g, k, a) = AlleleCounts(g, k, a) + 1
                    ' After the count is restored, a zero count for either drawn allele raises
                    ' error 9999.
                    If Me.AlleleCounts(g, k, a) = 0 Then
                        Err.Raise(9999)
                    End If
                    If Me.AlleleCounts(g, k, b) = 0 Then
                        Err.Raise(9999)
                    End If

                Else 'not the ANDERSON approach
                    If strWhichMethod = "RM" Then

                        'choose allele number one 
                        dblSum = 0
                        tempRand1 = kalinowski_library.RandomNumbers.RandomDouble()

                        SampleSizeAtLocus = Me.SampleSizes(g, k)
                        NAllelesAtLocus = Me.NAlleles(k)

                        For a = 0 To NAllelesAtLocus - 1
                            lngCount = Me.AlleleCounts(g, k, a)

                            dblSum = dblSum + (lngCount + (1 / NAllelesAtLocus)) / (SampleSizeAtLocus + 1)
                            If dblSum >= tempRand1 Then
                                Exit For
                            End If
                        Next a

                        'choose allele number two
                        dblSum = 0
                        tempRand1 = kalinowski_library.RandomNumbers.RandomDouble()


                        For b = 0 To NAllelesAtLocus - 1
                            lngCount = Me.AlleleCounts(g, k, b)

                            If b = a Then 'if the allele is the first one selected 
                                dblSum = dblSum + (lngCount + (1 / NAllelesAtLocus) + 1) / (SampleSizeAtLocus + 2)
                            Else
                                dblSum = dblSum + (lngCount + (1 / NAllelesAtLocus)) / (SampleSizeAtLocus + 2)

                            End If
                            If dblSum >= tempRand1 Then
                                Exit For
                            End If
                        Next b


                        'we now have two alleles chosen a and b
                        MixtureGenotypes(l, k, 0) = a
                        MixtureGenotypes(l, k, 1) = b

                    End If


                    ' BASELINE and RV draw the two copies independently and with replacement,
                    ' which assumes Hardy-Weinberg proportions within the population.
                    If strWhichMethod = "BASELINE" Or strWhichMethod = "RV" Then
                        'k is the locus
                        'l is the mixture individual number
                        For m = 0 To 1
                            'choose one allele randomly from the distribution of frequencies from the population

                            tempRand1 = kalinowski_library.RandomNumbers.RandomDouble()

                            dblSum = 0
                            For a = 0 To Me.NAlleles(k) - 1
                                dblSum = dblSum + FreqBaseline(g, k, a)
                                If dblSum >= tempRand1 Then
                                    Exit For
                                End If
                            Next a
                            MixtureGenotypes(l, k, m) = a

                        Next m
                    End If
                End If
            Next k


        Next l

        NewBaselineMixtureBootstrapped = New CBaselineMixture
        With NewBaselineMixtureBootstrapped

            .mNPops = Me.NPops
            .mPopIDs = Me.PopIDs

            'Make sure the locus data is added for the issues with mismatch of the loci
            .mNLoci = Me.NLoci
            .mLocusIDs = Me.LocusIDs
            .mMaxNAlleles = Me.MaxNAlleles
            .mNAlleles = Me.NAlleles
            .mAlleleIDs = Me.AlleleIDs
            .NGroups = Me.NGroups
            .GroupIDs = Me.GroupIDs
            .GroupIndexOfPops = Me.GroupIndexOfPops
            .strFisheryID = Me.strFisheryID
            .IndOrigins = OriginPops

            .mAlleleCounts = BootstrappedAlleleCountsBaseline
            .mAlleleFrequencies = BootstrappedAlleleFrequenciesBaseline
            .mSampleSizes = SampleSizesBoot
            .MixtureGenotypes = MixtureGenotypes
            .MixtureIDs = MixtureIDs
            .NMixture = NMixtureBoot
            .MixtureProportionsSample = MixtureProportionsSample
            .MixtureProportionsParametric = MixtureProportionsFisheryBoot

        End With

        Select Case strWhichMethod
            Case "RV"
                ' For RV, the reduced-variance frequencies that generated the data are kept as the
                ' new object's parametric frequencies. This lets the PARAMETRIC key score the new
                ' mixture against the frequencies that actually produced it. Clone copies the
                ' Double array.
                NewBaselineMixtureBootstrapped.AlleleFrequenciesParametric = CType(FreqBaseline.Clone, Double(,,))
            Case Else
                'do nothing
        End Select


    End Function
    ''' <summary>
    ''' Replaces this object's mixture in place with NMixtureControl fish simulated from the
    ''' baseline, and the baseline itself is kept. MixtureProportionsControl is read as counts when
    ''' its total exceeds 1 and as proportions otherwise. Only the RV and RM keys are accepted.
    ''' </summary>
    Public Sub SimulateMixtureForEmpiricalBaseline(ByVal strWhichMethod As String, _
         ByRef MixtureProportionsControl() As Double, ByVal NMixtureControl As Integer)

        Dim a As Integer, b As Integer, i As Integer, j As Integer
        Dim k As Integer, m As Integer, n As Integer
        Dim lngCount As Integer, lngNAllelesAtLocus As Integer, lngSampleSize As Integer

        Dim tempRand As Double
        Dim dblSum As Double
        Dim dblSumProportions As Double
        Dim IndMixtureCounts(-1) As Integer

        ReDim MixtureProportionsParametric(Me.NPops - 1)

        dblSumProportions = kalinowski_library.ArrayProcedures.Arrays_Sum(MixtureProportionsControl)

        Me.NMixture = NMixtureControl

        If dblSumProportions > 1 Then
            'if the mixture proportions are actually the numbers of fish
            ' just convert them to proportions
            For i = 0 To Me.NPops - 1
                ' Counts become proportions by dividing by NMixtureControl, so 40 of 200 gives
                ' 0.2.
                Me.MixtureProportionsParametric(i) = MixtureProportionsControl(i) / Me.NMixture
            Next i

        Else
            ' Clone gives MixtureProportionsParametric its own copy, so later changes to the
            ' caller's array do not reach it.
            MixtureProportionsParametric = CType(MixtureProportionsControl.Clone, Double())
        End If

        Select Case strWhichMethod

            Case "RV", "RM"

            Case Else
                Err.Raise(9999)
        End Select

        ReDim IndOrigins(Me.NMixture - 1) 'holds the origin of the individual
        ReDim Me.MixtureProportionsSample(Me.NPops - 1)


        ' The counts should add up to NMixtureControl, because IndOrigins holds exactly that many
        ' entries.
        If dblSumProportions > 1.0001 Then
            'in this case just put the proportions in a list of origins and define i equal to the number of 
            'mixture genotypes in the simulated sample
            i = 0
            For j = 0 To Me.NPops - 1
                For m = 1 To CInt(MixtureProportionsControl(j))
                    IndOrigins(i) = j
                    i = i + 1
                Next m
                MixtureProportionsSample(j) = MixtureProportionsControl(j) / Me.NMixture
            Next j
        Else

            'choose the baseline populations from which the individual fish come

            For m = 0 To Me.NMixture - 1
                j = RandomNumbers.RandomNumberDistribution(MixtureProportionsControl) 'Randomly pick a number based on the distribution of mixture proportions
                IndOrigins(m) = j
                MixtureProportionsSample(j) += 1
            Next m
            For j = 0 To Me.NPops - 1
                MixtureProportionsSample(j) = MixtureProportionsSample(j) / Me.NMixture
            Next j

        End If

        ReDim MixtureGenotypes(Me.NMixture - 1, Me.NLoci - 1, 1)

        ReDim IndMixtureCounts(Me.NPops - 1)
        ReDim Me.MixtureIDs(Me.NMixture - 1)


        'Choose the alleles for the mixture individual
        'cycle over all the mixture individuals and loci
        For m = 0 To Me.NMixture - 1
            'create the mixture individual ids
            j = IndOrigins(m)
            IndMixtureCounts(j) = IndMixtureCounts(j) + 1
            MixtureIDs(m) = Me.PopIDs(j) & "-" & CStr(IndMixtureCounts(j))

            'for this individual and its Origin pop at each locus, do the genotyping 
            For k = 0 To Me.NLoci - 1

                ' Assume genotypic equilibrium

                ' RM METHOD (Rannala and Mountain 1997)

                If strWhichMethod = "RM" Then

                    'choose allele number one 
                    dblSum = 0

                    tempRand = kalinowski_library.RandomNumbers.RandomDouble()

                    lngSampleSize = Me.SampleSizes(j, k)

                    lngNAllelesAtLocus = Me.NAlleles(k)

                    For a = 0 To lngNAllelesAtLocus - 1
                        lngCount = Me.AlleleCounts(j, k, a)
                        dblSum = dblSum + (lngCount + (1 / lngNAllelesAtLocus)) / (lngSampleSize + 1)
                        If dblSum >= tempRand Then
                            Exit For
                        End If
                    Next a

                    'choose allele number two
                    dblSum = 0

                    tempRand = kalinowski_library.RandomNumbers.RandomDouble()

                    For b = 0 To lngNAllelesAtLocus - 1
                        lngCount = Me.AlleleCounts(j, k, b)

                        If b = a Then 'if the allele is the first one selected 
                            dblSum = dblSum + (lngCount + (1 / lngNAllelesAtLocus) + 1) / (lngSampleSize + 2)
                        Else
                            dblSum = dblSum + (lngCount + (1 / lngNAllelesAtLocus)) / (lngSampleSize + 2)

                        End If
                        If dblSum >= tempRand Then
                            Exit For
                        End If
                    Next b

                    MixtureGenotypes(m, k, 0) = a
                    MixtureGenotypes(m, k, 1) = b

                End If

                If strWhichMethod = "RV" Then

                    For n = 0 To 1 'two alleles at this locus of this individual

                        'choose one allele randomly from the distribution of frequencies from the population
                        dblSum = 0
                        tempRand = kalinowski_library.RandomNumbers.RandomDouble()
                        'k is the locus

                        Dim NAllelesAtLocus As Integer = Me.NAlleles(k)
                        For a = 0 To NAllelesAtLocus - 1
                            ' The property builds the reduced-variance table only on its first
                            ' read, so calling it for every draw does not repeat that work.
                            dblSum = dblSum + AlleleFrequencies_ReducedVar(j, k, a)
                            If dblSum >= tempRand Then
                                Exit For
                            End If
                        Next a

                        MixtureGenotypes(m, k, n) = a

                    Next n 'for chromosome 1, and 2

                End If

            Next k
        Next m

        ' Marks the mixture as simulated in place of a file name.
        MixtureFile = "<simulated data>"
        MixtureID = "<simulated data>"

    End Sub
    ''' <summary>
    ''' Builds one bootstrap replicate. Baseline counts are regenerated by Rannala and Mountain
    ''' draws from this baseline's counts. The mixture is resampled from this mixture's fish with
    ''' replacement, keeping the same size.
    ''' </summary>
    Public Function BootstrappedBaselineMixture_ForCIs() As CBaselineMixture

        'JUST RANDOMLY RESAMPLES THE BASELINE AND THE MIXTURE
        Dim i As Integer, i2 As Integer, j As Integer, k As Integer, k2 As Integer, l As Integer
        Dim lngSampleSize As Integer
        Dim BootstrappedAlleleCountsBaseline(,,) As Integer
        Dim lngC1 As Integer, lngC2 As Integer
        Dim tempRand1 As Double, dblSum1 As Double
        Dim MixtureGenotypesBoot(,,) As Integer
        Dim dblSum2 As Double, lngNAlleles As Integer



        'create the baseline for baseline resampling
        ReDim BootstrappedAlleleCountsBaseline(Me.NPops - 1, Me.NLoci - 1, MaxNAlleles - 1)

        For j = 0 To Me.NPops - 1 'loop over all pop in baseline mixture 
            For k = 0 To Me.NLoci - 1 'loop over all loci
                lngNAlleles = Me.NAlleles(k)

                lngSampleSize = Me.SampleSizes(j, k)

                    'Assume genotypic equilibrium

                    'the genotype of each simulated individual is chosen based on the Rannala and Mountain method.
                    'When an allele is chosen it depletes the sample and so the calculation of the probability of choosing 
                    'the second allele must take this into account.  

                    If Int(lngSampleSize / 2) <> lngSampleSize / 2 Then Err.Raise(9999)

                    'loop over the number of simulated diploid fish to add to the sample
                    For l = 1 To CInt(Me.SampleSizes(j, k) / 2)

                        'select the first allele randomly in proportion to
                        'the observed allele frequencies in the population, (n + 1/a) / (N + 1)
                        dblSum1 = 0
                        tempRand1 = kalinowski_library.RandomNumbers.RandomDouble

                        For i = 0 To lngNAlleles - 1
                            lngC1 = Me.AlleleCounts(j, k, i)
                            dblSum1 = dblSum1 + (lngC1 + (1 / lngNAlleles)) / (lngSampleSize + 1)
                            If dblSum1 >= tempRand1 Then
                                Exit For
                            End If
                        Next i

                        'select a second allele by recalculating the frequencies with the first allele added to the sample

                        dblSum2 = 0
                        tempRand1 = kalinowski_library.RandomNumbers.RandomDouble
                        For k2 = 0 To lngNAlleles - 1
                            lngC2 = Me.AlleleCounts(j, k, k2)

                            If k2 = i Then 'if the allele is the first one selected 
                                dblSum2 = dblSum2 + (lngC2 + (1 / lngNAlleles) + 1) / (lngSampleSize + 2)
                            Else
                                dblSum2 = dblSum2 + (lngC2 + (1 / lngNAlleles)) / (lngSampleSize + 2)

                            End If
                            If dblSum2 >= tempRand1 Then
                                Exit For
                            End If
                        Next k2
                        'we now have two alleles chosen i and k2
                        'add the appropriate numbers to the count matrix  
                        BootstrappedAlleleCountsBaseline(j, k, i) = BootstrappedAlleleCountsBaseline(j, k, i) + 1
                        BootstrappedAlleleCountsBaseline(j, k, k2) = BootstrappedAlleleCountsBaseline(j, k, k2) + 1

                    Next l

            Next 'locus
        Next 'populations

        'Create the mixture for baseline resampling

        ReDim MixtureGenotypesBoot(Me.NMixture - 1, Me.NLoci - 1, 1)
        ' Each new fish copies the whole multilocus genotype of one randomly chosen original fish,
        ' which keeps the association between its loci. A given fish may be picked several times
        ' or not at all.
        For j = 0 To Me.NMixture - 1
            'generate the new individual by randomly choosing a multilocus genotype from the mixture
            i2 = kalinowski_library.RandomNumbers.RandomInteger(0, NMixture - 1)

            For k = 0 To Me.NLoci - 1
                MixtureGenotypesBoot(j, k, 0) = Me.MixtureGenotypes(i2, k, 0)
                MixtureGenotypesBoot(j, k, 1) = Me.MixtureGenotypes(i2, k, 1)
            Next k
        Next j

        BootstrappedBaselineMixture_ForCIs = New CBaselineMixture
        With BootstrappedBaselineMixture_ForCIs

            .mNPops = Me.NPops
            .mPopIDs = Me.PopIDs
            .mNLoci = Me.NLoci
            .mLocusIDs = Me.LocusIDs
            .mMaxNAlleles = Me.MaxNAlleles
            .mNAlleles = Me.NAlleles
            .mAlleleIDs = Me.AlleleIDs
            .NGroups = Me.NGroups
            .GroupIDs = Me.GroupIDs
            .GroupIndexOfPops = Me.GroupIndexOfPops
            .AlleleFrequenciesParametric = Me.AlleleFrequenciesParametric
            .strFisheryID = Me.strFisheryID

            .mAlleleCounts = BootstrappedAlleleCountsBaseline
            .mSampleSizes = Me.mSampleSizes
            .MixtureGenotypes = MixtureGenotypesBoot
            .NMixture = Me.NMixture
            .MixtureProportionsParametric = Me.MixtureProportionsParametric
        End With


    End Function


    ''' <summary>
    ''' For each mixture fish, OriginsPop and OriginsPopProb list populations by decreasing
    ''' posterior probability, so column 0 is the most likely origin. OriginsRU and OriginsRUProb
    ''' list reporting units the same way. Reporting units must already be set by ReadGroups, and
    ''' with NGroups = 0 the unit arrays have no columns.
    ''' </summary>
    Public Sub OriginsEstimate_SortedProbs(ByRef OriginsPop(,) As Integer, _
            ByRef OriginsPopProb(,) As Double, ByRef OriginsRU(,) As Integer, ByRef OriginsRUProb(,) As Double, _
             ByRef m() As Double, ByVal strWhichMethod As String)
        'This expects that the reporting units have been created already


        ReDim OriginsPop(Me.NMixture - 1, Me.NPops - 1)
        ReDim OriginsPopProb(Me.NMixture - 1, Me.NPops - 1)
        ReDim OriginsRU(Me.NMixture - 1, Me.NGroups - 1)
        ReDim OriginsRUProb(Me.NMixture - 1, Me.NGroups - 1)

        Dim ProbMLGenotypes_Baseline(,) As Double
        Dim ProbMLGenotypes_Mixture(,) As Double
        Dim i As Integer, j As Integer, k As Integer, j3 As Integer
        Dim k2 As Integer
        Dim j2 As Integer


        'first estimate assignment probabilities
        'then calculate probs in reporting units

        ProbMLGenotypes_Baseline = ProbabilityMultilocusGenotypesFromBaseline(strWhichMethod)
        ProbMLGenotypes_Mixture = ProbabilityMultilocusGenotypeInMixture(m, ProbMLGenotypes_Baseline)


        'loop over fish in the mixture
        For i = 0 To Me.NMixture - 1
            ' the probability of origin for each population and then 
            'populate the OriginsPop array with the results and sort it by probability
            Dim sumProbOverAllPops As Double = 0
            For j = 0 To Me.NPops - 1
                sumProbOverAllPops = sumProbOverAllPops + ProbMLGenotypes_Mixture(i, j)
            Next j
            For j = 0 To Me.NPops - 1
                OriginsPop(i, j) = j
                OriginsPopProb(i, j) = ProbMLGenotypes_Mixture(i, j) / sumProbOverAllPops

            Next j


            If Me.NGroups > 0 Then 'For the ones with reporting units 
                'need to populate the list of reporting groups
                'just add the population probabilities
                For j = 0 To Me.NGroups - 1
                    OriginsRU(i, j) = j
                    For j2 = 0 To Me.NPopsPerReportingUnit(j) - 1
                        k = Me.PopsInGroups(j, j2)
                        ' A reporting unit's probability is the sum over its populations, so
                        ' populations at 0.5 and 0.2 in one unit give 0.7. PopsInGroups is indexed
                        ' (group, member).
                        OriginsRUProb(i, j) = OriginsRUProb(i, j) + OriginsPopProb(i, k)
                    Next j2
                Next j
            End If

            'then sort the probabilities and origin pops
            ' Exchange sort, NPops squared steps per fish. Population indices are swapped together
            ' with their probabilities so each pair stays matched.
            For j = 0 To Me.NPops - 1
                For j3 = j + 1 To Me.NPops - 1
                    If OriginsPopProb(i, j3) > OriginsPopProb(i, j) Then
                        kalinowski_library.Sorting.SwapDoubles(OriginsPopProb(i, j), OriginsPopProb(i, j3))


                        kalinowski_library.Sorting.SwapDoubles(OriginsPop(i, j), OriginsPop(i, j3))
                    End If
                    ' Equal probabilities are swapped with chance 0.5, so ties are not always
                    ' settled in favour of the lower population index.
                    If OriginsPopProb(i, j3) = OriginsPopProb(i, j) And kalinowski_library.RandomNumbers.RandomDouble < 0.5 Then
                        kalinowski_library.Sorting.SwapDoubles(OriginsPopProb(i, j), OriginsPopProb(i, j3))
                        kalinowski_library.Sorting.SwapDoubles(OriginsPop(i, j), OriginsPop(i, j3))
                    End If
                Next j3
            Next j


            'sort the RUs after determining the prob
            If Me.NGroups > 0 Then
                ' Reporting units use the same exchange sort but keep the lower index on ties.
                For k = 0 To Me.NGroups - 1
                    For k2 = k + 1 To Me.NGroups - 1
                        If OriginsRUProb(i, k2) > OriginsRUProb(i, k) Then
                            kalinowski_library.Sorting.SwapDoubles(OriginsRUProb(i, k), OriginsRUProb(i, k2))
                            kalinowski_library.Sorting.SwapDoubles(OriginsRU(i, k), OriginsRU(i, k2))
                        End If
                    Next k2
                Next k

            End If

        Next i

    End Sub
    Public Sub OriginsEstimate_BestEstimates(ByRef OriginsPop() As Integer, ByRef m() As Double, ByVal strWhichMethod As String)

        'This subroutine estimates the Origins of the individuals
        'the best assignments and return them to the array "OriginsPop()"
        'allele frequencies in the pops must be estimated before this is called, EM must be run before this is called

        Dim i As Integer, j As Integer

        ReDim OriginsPop(Me.NMixture - 1)

        Dim ProbMLGenotypes_Baseline(,) As Double
        Dim ProbMLGenotypes_Mixture(,) As Double


        ProbMLGenotypes_Baseline = ProbabilityMultilocusGenotypesFromBaseline(strWhichMethod)

        ProbMLGenotypes_Mixture = ProbabilityMultilocusGenotypeInMixture(m, ProbMLGenotypes_Baseline)
        'need to estimate the contribution to the Origins
        Dim bestProb As Double
        For i = 0 To Me.NMixture - 1
            bestProb = 0
            For j = 0 To Me.NPops - 1
                'find the highest probability across pops
                If ProbMLGenotypes_Mixture(i, j) > bestProb Then
                    OriginsPop(i) = j
                    bestProb = ProbMLGenotypes_Mixture(i, j)

                End If
            Next j
        Next i

    End Sub
    Public Sub OriginsEstimate_AllProbabilities(ByRef PopProb(,) As Double, ByRef RUProb(,) As Double, ByRef m() As Double)

        Dim ProbMLGenotypes_Baseline(,) As Double
        Dim ProbMLGenotypes_Mixture(,) As Double
        Dim i As Integer, j As Integer, k As Integer, j2 As Integer
        ReDim PopProb(Me.NMixture - 1, Me.NPops - 1)
        ReDim RUProb(Me.NMixture - 1, Me.NGroups - 1)

        ' This routine always uses Rannala and Mountain frequencies, whatever key produced m.
        ProbMLGenotypes_Baseline = ProbabilityMultilocusGenotypesFromBaseline("RM")
        ProbMLGenotypes_Mixture = ProbabilityMultilocusGenotypeInMixture(m, ProbMLGenotypes_Baseline)
        'need to estimate the contribution to the Origins
        For i = 0 To Me.NMixture - 1
            ' the probability of origin 
            Dim sumProbOverAllPops As Double = 0
            For j = 0 To Me.NPops - 1
                sumProbOverAllPops = sumProbOverAllPops + ProbMLGenotypes_Mixture(i, j)
            Next j
            For j = 0 To Me.NPops - 1
                PopProb(i, j) = ProbMLGenotypes_Mixture(i, j) / sumProbOverAllPops
            Next j

            If Me.NGroups > 0 Then
                'need to populate the list
                For j = 0 To Me.NGroups - 1
                    For j2 = 0 To Me.NPopsPerReportingUnit(j) - 1
                        k = Me.PopsInGroups(j, j2)
                        RUProb(i, j) = RUProb(i, j) + PopProb(i, k)
                    Next j2
                Next
            End If
        Next i
    End Sub

    Public Function PopInGroup() As Boolean(,)

        Dim k As Integer, m As Integer, j As Integer
        Dim InGroup(Me.NPops - 1, Me.NGroups - 1) As Boolean

        For k = 0 To Me.NGroups - 1
            For m = 0 To Me.NPopsPerReportingUnit(k) - 1
                j = Me.PopsInGroups(k, m)
                InGroup(j, k) = True
            Next m
        Next k
        Return InGroup
    End Function

    ''' <summary>
    ''' Returns an NPops by NPops table. The row is the population a baseline fish was sampled from
    ''' and the column is the population it was assigned to, so the diagonal counts correct
    ''' assignments.
    ''' </summary>
    Public Function LeaveOneOutAssignmentTest() As Integer(,)

        'leave one out assignment test to look at population resolution

        Dim a As Integer, b As Integer, i As Integer, j As Integer, k As Integer, m As Integer
        Dim prob As Double
        Dim lngSampleSize As Integer
        Dim NAll As Integer
        Dim lngC1 As Integer, lngC2 As Integer
        Dim GenotypeProb As Double
        Dim MaxProb As Double
        Dim BestPop As Integer
        Dim AssignmentCounts(Me.NPops - 1, Me.NPops - 1) As Integer

        For i = 0 To Me.NPops - 1
            For j = 0 To Me.NIndsPerPop(i) - 1
                'for each individual, remove one copy of its alleles per locus
                MaxProb = -9999
                BestPop = -1
                For k = 0 To Me.NPops - 1
                    prob = 0
                    For m = 0 To Me.NLoci - 1
                        a = Me.Genotypes(i, j, m, 0)
                        b = Me.Genotypes(i, j, m, 1)
                        ' A fish with any missing allele is skipped entirely and is counted
                        ' nowhere in the table.
                        If a = -1 OrElse b = -1 Then GoTo NextJ
                        lngC1 = Me.AlleleCounts(k, m, a)
                        lngC2 = Me.AlleleCounts(k, m, b)
                        lngSampleSize = Me.SampleSizes(k, m)
                        NAll = Me.NAlleles(m)


                        ' When a fish is scored against its own population, its two gene copies
                        ' are removed first so it is not compared with itself.
                        If k = i Then
                            If a = b Then
                                lngC1 = lngC1 - 2
                            Else
                                lngC1 = lngC1 - 1
                                lngC2 = lngC2 - 1
                            End If
                            lngSampleSize = lngSampleSize - 2
                        End If
                        If a = b Then
                            'if the genotype is a homozygous one
                            GenotypeProb = (lngC1 + (1 / NAll) + 1) * (lngC1 + (1 / NAll)) / ((lngSampleSize + 1) * (lngSampleSize + 2))
                        Else
                            'if the genotype is a heterozygote
                            GenotypeProb = 2 * (lngC1 + (1 / NAll)) * (lngC2 + (1 / NAll)) / ((lngSampleSize + 1) * (lngSampleSize + 2))
                        End If
                        ' Log-likelihoods are summed instead of multiplying probabilities, which
                        ' keeps products over many loci from underflowing. The ranking of
                        ' populations stays the same.
                        prob = prob + Math.Log(GenotypeProb)
                    Next m
                    If prob > MaxProb Then
                        MaxProb = prob
                        BestPop = k
                    End If
                Next k
                AssignmentCounts(i, BestPop) = AssignmentCounts(i, BestPop) + 1
NextJ:
            Next j

        Next i

        Return AssignmentCounts

    End Function
    ''' <summary>
    ''' Loads the first sample of a GENEPOP file as the mixture. Loci must carry the same names in
    ''' the same order as the baseline. Alleles found only in the mixture are appended to the
    ''' baseline's allele list, where they have no copies. Both sets of genotypes are then
    ''' renumbered by increasing allele ID. A locus mismatch shows a message and returns False.
    ''' </summary>
    Public Function OpenMixtureGENEPOP(Optional ByVal strPath As String = "") As Boolean

        Dim GENEPOPC As New CGenotypesInSamples
        GENEPOPC.ReadGENEPOPFile(strPath)


        Me.MixtureID = GENEPOPC.ID
        Me.MixtureFile = strPath

        'create new variables to use to store the export
        Dim GENEPOPAlleleIDs(,) As Integer = GENEPOPC.AlleleIDs ' the IDs of the alleles as arranged in the GENEPOP file
        Dim GENEPOPNAlleles() As Integer = GENEPOPC.NAlleles ' the numbers of alleles at each locus in the GENEPOP file
        Dim GENEPOPgenotypes(,,,) As Integer = GENEPOPC.Genotypes ' the genotypes in the GENEPOP file

        Dim i As Integer, j As Integer, k As Integer, jj As Integer
        'test to make sure the loci match the baseline
        For j = 0 To Me.NLoci - 1
            If GENEPOPC.LocusIDs(j) <> Me.mLocusIDs(j) Then
                System.Windows.Forms.MessageBox.Show("The locus names in the mixture file do not seem to match the locus names in the baseline.", "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                Return False

            End If
        Next j

        'create new variables to store the allele indices that match the indexing from the baseline
        Dim GENEPOPAlleleIndices As Integer(,) = New Integer(Me.NLoci - 1, GENEPOPC.MaxNAlleles - 1) {}
        ' Allows up to 1000 allele IDs per locus while new alleles are appended. The array is
        ' trimmed back to MaxNAlleles at the end.
        ReDim Preserve Me.mAlleleIDs(Me.NLoci - 1, 999) 'for now go up to 999 alleles at each locus
        Dim AlleleAlreadyExists As Boolean
        For j = 0 To Me.NLoci - 1
            For i = 0 To GENEPOPNAlleles(j) - 1
                AlleleAlreadyExists = False 'set the default to false
                For k = 0 To Me.mNAlleles(j) - 1
                    If Me.mAlleleIDs(j, k) = GENEPOPAlleleIDs(j, i) Then
                        AlleleAlreadyExists = True
                        ' GENEPOPAlleleIndices(j, i) maps the i-th allele of the file to its index
                        ' in the baseline list. Example: baseline alleles 120 and 135 with file
                        ' alleles 135 and 150 map to 1 and 2, and 150 is appended.
                        GENEPOPAlleleIndices(j, i) = k
                        Exit For
                    End If
                Next k
                'if the allele does not exist then add it to the Baseline
                If Not AlleleAlreadyExists Then

                    Me.NAlleles(j) = Me.NAlleles(j) + 1
                    k = Me.NAlleles(j) - 1
                    GENEPOPAlleleIndices(j, i) = k
                    If Me.mNAlleles(j) > Me.mMaxNAlleles Then Me.mMaxNAlleles = Me.mNAlleles(j)
                    Me.mAlleleIDs(j, k) = GENEPOPAlleleIDs(j, i)

                End If
            Next i
        Next j

        ' reset the number of individuals in the mixture and redim everything as necessary

        Me.NMixture = GENEPOPC.NIndsPerPop(0)

        ReDim Me.MixtureGenotypes(Me.NMixture - 1, Me.NLoci - 1, 1)

        Dim ALLELEINDEX As Integer
        For j = 0 To Me.NLoci - 1
            For jj = 0 To Me.NMixture - 1
                ' First index 0: only the first sample in the file is read.
                ALLELEINDEX = GENEPOPgenotypes(0, jj, j, 0)
                If ALLELEINDEX <> -1 Then
                    Me.MixtureGenotypes(jj, j, 0) = GENEPOPAlleleIndices(j, ALLELEINDEX)
                Else
                    Me.MixtureGenotypes(jj, j, 0) = -1
                End If

                ALLELEINDEX = GENEPOPgenotypes(0, jj, j, 1)
                If ALLELEINDEX <> -1 Then
                    Me.MixtureGenotypes(jj, j, 1) = GENEPOPAlleleIndices(j, ALLELEINDEX)
                Else
                    Me.MixtureGenotypes(jj, j, 1) = -1
                End If
            Next jj
        Next j

        'read the mixture IDs and put them into the fish
        ReDim Me.MixtureIDs(Me.NMixture - 1)
        For jj = 0 To NMixture - 1
            Me.MixtureIDs(jj) = GENEPOPC.IndIDs(0, jj)
        Next jj

        ' The trim leaves only real allele slots for the sort that follows. That sort renumbers
        ' baseline and mixture genotypes together, so both must be in place before it runs.
        ReDim Preserve Me.mAlleleIDs(Me.NLoci - 1, Me.mMaxNAlleles - 1)

        'sort the alleles of the baseline and the new mixture by allele ID
        Call Me.SortAlleleIDsInBaselineMixture()

        OpenMixtureGENEPOP = True

    End Function

    ''' <summary>
    ''' Indexed (fish, locus, copy), where copy is 0 or 1. Values are indices into this baseline's
    ''' allele list at that locus, and -1 marks a missing allele.
    ''' </summary>
    Property MixtureGenotypes() As Integer(,,)

        Get
            Return Me.mMixtureGenotypes
        End Get
        Set(ByVal value As Integer(,,))
            Me.mMixtureGenotypes = value
        End Set
    End Property

    ''' <summary>
    ''' Reorders each locus's alleles by increasing ID. Every allele index in the baseline and
    ''' mixture genotypes is rewritten to match. Counts and frequencies are then recomputed from the
    ''' renumbered genotypes.
    ''' </summary>
    Sub SortAlleleIDsInBaselineMixture()

        Dim AlleleIDArray() As Integer  'holds the allele IDs from the allele IDs array in the baseline before the sort
        Dim mSortAlleleIDs(,) As Integer  'holds the sorted allele IDs
        Dim i As Integer, j As Integer, l As Integer, m As Integer, k As Integer, num As Integer
        ReDim mSortAlleleIDs(Me.NLoci - 1, Me.MaxNAlleles - 1)
        For m = 0 To Me.NLoci - 1
            ReDim AlleleIDArray(Me.NAlleles(m) - 1)
            Dim SortedIndex() As Integer, ReverseSortedIndex() As Integer
            ReDim ReverseSortedIndex(Me.NAlleles(m) - 1)
            'copy the allele IDs to an array
            For j = 0 To Me.NAlleles(m) - 1
                AlleleIDArray(j) = Me.AlleleIDs(m, j)
            Next j

            'get the index of the allele IDs in order of increasing Allele ID

            SortedIndex = kalinowski_library.Sorting.HeapSortIndex(AlleleIDArray, False)
            For j = 0 To Me.NAlleles(m) - 1
                ' SortedIndex(j) is the old index of the j-th smallest ID, and ReverseSortedIndex
                ' maps an old index to its new position. Example: IDs 150, 120, 135 give
                ' SortedIndex 1, 2, 0 and ReverseSortedIndex 2, 0, 1, so old allele 0 (ID 150)
                ' becomes allele 2.
                ReverseSortedIndex(SortedIndex(j)) = j
            Next j

            'then use the sorted index list to resort the alleles in the baseline
            For j = 0 To Me.NAlleles(m) - 1
                l = SortedIndex(j)
                mSortAlleleIDs(m, j) = Me.AlleleIDs(m, l)
            Next j

            'reassign the allele indices of the baseline genotypes
            For l = 0 To Me.NPops - 1
                For k = 0 To Me.NIndsPerPop(l) - 1
                    For j = 0 To 1
                        i = Me.Genotypes(l, k, m, j)
                        ' -1 stays -1, so missing alleles keep their marker through the
                        ' renumbering.
                        If i = -1 Then
                            num = -1
                        Else
                            num = ReverseSortedIndex(i)
                        End If
                        Me.Genotypes(l, k, m, j) = num
                    Next j
                Next k
            Next l
            'also need to treat the mixture
            If Me.NMixture > 0 Then
                For k = 0 To Me.NMixture - 1
                    For j = 0 To 1
                        i = MixtureGenotypes(k, m, j)
                        If i = -1 Then
                            num = -1
                        Else
                            num = ReverseSortedIndex(i)
                        End If
                        Me.MixtureGenotypes(k, m, j) = num
                    Next j
                Next k
            End If
        Next m

        'store the sorted allele IDs in the baseline
        Me.mAlleleIDs = mSortAlleleIDs

        'recalculate the allele counts and frequencies
        Call Me.CalculateCountsFrequenciesSampleSizes()

    End Sub

    Public Function ReadGroups(ByVal strPath As String) As Boolean

        'reads the reporting group of each population from the file.
        'Each line after the first holds a population ID followed by the ID of its reporting group.
        'NGroups is set to the number of reporting groups, NPopsPerReportingUnit to the number of populations
        'in each group, GroupIndexOfPops to the index of the group of each population and PopsInGroups
        'to the indices of the populations in each group (filled with -1 where there is no population).

        Dim intNum As Integer, strTemp As String, strPopID As String
        Dim i As Integer, j As Integer, k As Integer
        Dim NumGroups As Integer
        Dim MaxPopsInGroup As Integer
        Dim bln As Boolean

        Dim strData() As String
        Dim strTemp2 As String

        Dim ReadArrayFromFile As Boolean = kalinowski_library.FileProcedures.Files_ReadArrayFromFilePath(strPath, strData)
        If ReadArrayFromFile = False Then Return False

        ' This local GroupIDs hides the field until it is assigned to Me.GroupIDs at the end. It
        ' is sized NPops because there can be at most one group per population.
        Dim GroupIDs(Me.NPops - 1) As String

        ReDim GroupIndexOfPops(Me.NPops - 1)
        Dim RUC(Me.NPops - 1) As Integer

        For i = 0 To Me.NPops - 1
            strTemp = strData(i + 1)
            Call kalinowski_library.Strings.Strings_GetNextString(strTemp, strPopID, "TAB", "SPACE", "", "", "", "")

            strTemp2 = strTemp

            j = Array.IndexOf(PopIDs, strPopID)
            If j = -1 Then
                Windows.Forms.MessageBox.Show("There seems to be a population in the reporting group file that is not listed in the baseline file." & vbNewLine & vbNewLine & _
                    "Please check '" & strPopID & "' on line " & CStr(i + 2) & ".", "ONCOR", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                Return False
            End If

            'find the group of this population or add a new one
            bln = False

            ' Groups are numbered in the order they first appear in the file.
            For k = 0 To NumGroups - 1
                If strTemp2 = GroupIDs(k) Then
                    bln = True
                    intNum = k
                    Exit For
                End If
            Next k
            If bln = False Then
                NumGroups = NumGroups + 1
                intNum = NumGroups - 1
                GroupIDs(NumGroups - 1) = strTemp2
            End If

            GroupIndexOfPops(j) = intNum

            'count the populations in the reporting unit

            RUC(intNum) = RUC(intNum) + 1

            If RUC(intNum) > MaxPopsInGroup Then
                MaxPopsInGroup = RUC(intNum)
            End If

        Next i

        ReDim Preserve GroupIDs(NumGroups - 1)
        ReDim Preserve RUC(NumGroups - 1)

        ReDim PopsInGroups(NumGroups - 1, MaxPopsInGroup - 1)


        '(Fills the two dimension array of the populations indices in their reporting units).
        Call kalinowski_library.ArrayProcedures.FillArray(PopsInGroups, -1)

        '(MemberCounter keeps track of the number of times we add populations to each reporting unit).
        Dim MemberCounter() As Integer
        ReDim MemberCounter(NumGroups - 1)
        ' Each row lists its populations in baseline order, padded with -1. Example: A in G1, B in
        ' G2 and C in G1 give rows 0, 2 and 1, -1, with NPopsPerReportingUnit 2 and 1.
        For i = 0 To Me.NPops - 1
            intNum = Me.GroupIndexOfPops(i)
            MemberCounter(intNum) = MemberCounter(intNum) + 1
            Me.PopsInGroups(intNum, MemberCounter(intNum) - 1) = i
        Next i

        ' NGroups, NPopsPerReportingUnit and GroupIDs are replaced only after the whole file has
        ' been read. GroupIndexOfPops is redimensioned at the start, so an early return leaves it
        ' cleared or partly filled.
        Me.NGroups = NumGroups
        Me.NPopsPerReportingUnit = RUC
        Me.GroupIDs = GroupIDs

        Return True
    End Function
    Public Function GroupsToString() As String


        Dim sb1 As New Text.StringBuilder
        Dim MaxLengthGroupID As Integer, i As Integer, j As Integer

        For i = 0 To Me.NGroups - 1 'find max length
            If Me.GroupIDs(i).Length > MaxLengthGroupID Then MaxLengthGroupID = Me.GroupIDs(i).Length
        Next i
        For i = 0 To Me.NGroups - 1 'for each group, add a tab-delimited line that list the group ID and the pop ids for all the populations in that group
            ' Each line is "ID:" padded to the longest group ID, then a tab, then the population
            ' IDs joined by ", ".
            sb1.Append((Me.GroupIDs(i) & ":").PadRight(MaxLengthGroupID) & vbTab)
            For j = 0 To Me.NPopsPerReportingUnit(i) - 1
                sb1.Append(Me.PopIDs(Me.PopsInGroups(i, j)))
                If j < Me.NPopsPerReportingUnit(i) - 1 Then sb1.Append(", ")
            Next j
            If i < Me.NGroups - 1 Then sb1.AppendLine()
        Next i

        Return sb1.ToString

    End Function

    Function SumOverGroups(ByVal popdata() As Double) As Double()

        ' ---------------------
        ' |--- Sum Over RU ---|
        ' ---------------------

        'This procedure adds the data of the populations in each reporting unit and returns the totals
        'for each reporting unit. The data must be given in the order of the populations in the baseline.

        Dim intPop As Integer, intReportingGroup As Integer 'the population index and the index of its reporting unit
        Dim dblData() As Double
        ReDim dblData(Me.NGroups - 1)

        ' popdata must follow baseline population order. Example: 0.2, 0.3 and 0.5 for populations
        ' in groups 0, 1 and 0 give 0.7 and 0.3.
        For intPop = 0 To Me.NPops - 1
            intReportingGroup = Me.GroupIndexOfPops(intPop)
            dblData(intReportingGroup) = dblData(intReportingGroup) + popdata(intPop)
        Next intPop
        Return dblData

    End Function

    Public Function ReadCONTROLFile(ByVal strPath As String) As Boolean

        'reads the fishery ID and the mixture proportion of each population from the file

        Dim strData() As String
        Dim i As Integer, PopIndex As Integer
        Dim strLine As String, strPopID As String, strProportion As String
        Dim dblSum As Double

        ' A population that is not listed keeps a proportion of 0, and a population listed twice
        ' takes the later value.
        ReDim MixtureProportionsParametric(Me.NPops - 1)

        If kalinowski_library.FileProcedures.Files_ReadArrayFromFilePath(strPath, strData) Then
            strFisheryID = strData(0)
            For i = 0 To Me.NPops - 1
                strLine = strData(i + 1)
                Try
                    kalinowski_library.Strings.Strings_GetNextString(strLine, strPopID, "TAB", "SPACE", "", "", "", "")
                Catch ex As Exception
                    Windows.Forms.MessageBox.Show("There was a problem reading the population name in line " & CStr(i + 1) & ". The file was not opened.", "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
                End Try
                Try
                    PopIndex = Array.IndexOf(PopIDs, strPopID)
                    If PopIndex = -1 Then
                        Windows.Forms.MessageBox.Show("There was a problem matching the population name '" & strPopID & "' in the mixture file with a population name in the baseline." & vbNewLine & "The line number for this problem is " & CStr(i + 1), "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
                        Return False
                    End If
                Catch ex As Exception
                    Windows.Forms.MessageBox.Show("There is some kind of error in line " & CStr(i + 1) & " of the file.", "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
                    Return False
                End Try
                Try
                    kalinowski_library.Strings.Strings_GetNextString(strLine, strProportion, "TAB", "SPACE", "", "", "", "")
                    MixtureProportionsParametric(PopIndex) = CDbl(strProportion)
                Catch ex As Exception
                    Windows.Forms.MessageBox.Show("There was a problem reading the mixture proportion associated with " & strPopID & "." & vbNewLine & vbNewLine & "The file was not opened.", "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand)
                    Return False
                End Try
            Next i

            For i = 0 To Me.NPops - 1
                dblSum = dblSum + MixtureProportionsParametric(i)
            Next i

            ' The comparison with 1 is exact, so a total that is off only through rounding also
            ' brings up the prompt. Answering Yes divides by the total, so 30 and 70 become 0.3
            ' and 0.7.
            If dblSum <> 1 Then
                If Windows.Forms.MessageBox.Show("The mixture proportions in this file sum to " & CStr(dblSum) & "." & vbNewLine & "Do you want to divide all the proportions in the file by this amount so that they sum to 1.0? & " & vbNewLine & "(If you select 'No' the file will not be opened.", "ONCOR", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                    For i = 0 To Me.NPops - 1
                        MixtureProportionsParametric(i) = MixtureProportionsParametric(i) / dblSum
                    Next i
                Else
                    Return False
                End If
            End If
            Return True
        End If

        Return False

    End Function

    ReadOnly Property MaxLengthPopRUID As Integer
        Get
            ' 0 means not yet computed. After that the value is kept, so IDs or groups loaded
            ' later do not change it.
            If mMaxLengthPopRUID = 0 Then
                Dim i As Integer, j As Integer

                For i = 0 To Me.mNPops - 1
                    If Me.PopIDs(i).Length > mMaxLengthPopRUID Then mMaxLengthPopRUID = Me.PopIDs(i).Length
                Next i
                If Me.NGroups > 0 Then
                    For j = 0 To Me.NGroups - 1
                        If Me.GroupIDs(j).Length > mMaxLengthPopRUID Then mMaxLengthPopRUID = Me.GroupIDs(j).Length
                    Next j
                End If
            End If

            Return mMaxLengthPopRUID

        End Get
    End Property

End Class
