' Replacement for the maker's utility library (kalinowski_library), written from the program's callers:
' the genotypes of fish in samples (populations), read from a GENEPOP file, with their allele counts,
' sample sizes and frequencies.
''' <summary>
''' Indexes: pop, individual, locus, copy 0/1, allele index. Allele indexes number the allele codes
''' of a locus in order of first appearance; -1 marks a missing allele. Counts and sample sizes are
''' in gene copies, from the fish typed at both copies of a locus.
''' </summary>
Public Class CGenotypesInSamples

    Protected mNPops As Integer
    Protected mNLoci As Integer
    Protected mPopIDs() As String
    Protected mLocusIDs() As String
    Protected mNAlleles() As Integer
    Protected mMaxNAlleles As Integer
    Protected mAlleleIDs(,) As Integer
    Protected mAlleleCounts(,,) As Integer
    Protected mAlleleFrequencies(,,) As Double
    Protected mSampleSizes(,) As Integer
    Protected mGenotypes(,,,) As Integer
    Protected mIndIDs(,) As String
    Protected mNIndsPerPop() As Integer
    Private mDataMissing(,) As Boolean
    Private mDataMissingSampleSizes(,) As Integer 'the sample sizes mDataMissing was built from
    Private mFileName As String
    Private mID As String

    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    Public ReadOnly Property ID() As String
        Get
            Return mID
        End Get
    End Property

    Public ReadOnly Property NPops() As Integer
        Get
            Return mNPops
        End Get
    End Property

    Public ReadOnly Property NLoci() As Integer
        Get
            Return mNLoci
        End Get
    End Property

    Public ReadOnly Property PopIDs() As String()
        Get
            Return mPopIDs
        End Get
    End Property

    Public ReadOnly Property LocusIDs() As String()
        Get
            Return mLocusIDs
        End Get
    End Property

    Public ReadOnly Property NIndsPerPop() As Integer()
        Get
            Return mNIndsPerPop
        End Get
    End Property

    Public ReadOnly Property IndIDs() As String(,)
        Get
            Return mIndIDs
        End Get
    End Property

    Public ReadOnly Property NAlleles() As Integer()
        Get
            Return mNAlleles
        End Get
    End Property

    Public ReadOnly Property MaxNAlleles() As Integer
        Get
            Return mMaxNAlleles
        End Get
    End Property

    Public ReadOnly Property AlleleIDs() As Integer(,)
        Get
            Return mAlleleIDs
        End Get
    End Property

    Public ReadOnly Property Genotypes() As Integer(,,,)
        Get
            Return mGenotypes
        End Get
    End Property

    Public ReadOnly Property AlleleCounts() As Integer(,,)
        Get
            Return mAlleleCounts
        End Get
    End Property

    Public ReadOnly Property SampleSizes() As Integer(,)
        Get
            Return mSampleSizes
        End Get
    End Property

    Public ReadOnly Property AlleleFrequencies() As Double(,,)
        Get
            Return mAlleleFrequencies
        End Get
    End Property

    Public ReadOnly Property PopIDsMaxLength() As Integer
        Get
            Dim MaxLength As Integer
            For i As Integer = 0 To mNPops - 1
                If mPopIDs(i).Length > MaxLength Then MaxLength = mPopIDs(i).Length
            Next
            Return MaxLength
        End Get
    End Property

    ''' <summary>
    ''' True where no fish of the population is typed at the locus (sample size 0). Built once for
    ''' each sample-size array, since the genotype probabilities read it for every fish.
    ''' </summary>
    Public ReadOnly Property DataMissing() As Boolean(,)
        Get
            If mDataMissingSampleSizes IsNot mSampleSizes Then
                ReDim mDataMissing(mNPops - 1, mNLoci - 1)
                For i As Integer = 0 To mNPops - 1
                    For k As Integer = 0 To mNLoci - 1
                        mDataMissing(i, k) = (mSampleSizes(i, k) = 0)
                    Next
                Next
                mDataMissingSampleSizes = mSampleSizes
            End If
            Return mDataMissing
        End Get
    End Property

    ''' <summary>
    ''' The counts summed over populations, indexed (locus, allele).
    ''' </summary>
    Public ReadOnly Property AlleleCountsGlobal() As Integer(,)
        Get
            Dim Counts(mNLoci - 1, mMaxNAlleles - 1) As Integer
            For i As Integer = 0 To mNPops - 1
                For k As Integer = 0 To mNLoci - 1
                    For a As Integer = 0 To mNAlleles(k) - 1
                        Counts(k, a) += mAlleleCounts(i, k, a)
                    Next
                Next
            Next
            Return Counts
        End Get
    End Property

    ''' <summary>
    ''' Reads a GENEPOP file: the title line, the locus names (one a line or comma-separated), then a
    ''' "Pop" line before each sample and one line a fish, "ID, 112140 098102 ...", with 2- or
    ''' 3-digit alleles and 0 for a missing one. Returns False, with nothing set, when the file can't
    ''' be read or isn't GENEPOP.
    ''' </summary>
    Public Function ReadGENEPOPFile(ByVal strPath As String) As Boolean
        Dim strLines() As String
        If Not FileProcedures.Files_ReadArrayFromFilePath(strPath, strLines) OrElse strLines.Length = 0 Then Return False
        Try
            Dim Loci As New List(Of String)
            Dim Samples As New List(Of List(Of String))
            For Each strLine As String In strLines.Skip(1)
                If strLine.Trim = "" Then Continue For
                If strLine.Trim.ToUpper = "POP" Then
                    Samples.Add(New List(Of String))
                ElseIf Samples.Count = 0 Then
                    Loci.AddRange(From strLocus In strLine.Split(","c) Where strLocus.Trim <> "" Select strLocus.Trim)
                Else
                    Samples(Samples.Count - 1).Add(strLine)
                End If
            Next
            If Loci.Count = 0 OrElse Samples.Count = 0 OrElse Samples.Any(Function(s) s.Count = 0) Then Return False

            Dim NLoci As Integer = Loci.Count, NPops As Integer = Samples.Count
            Dim MaxNInds As Integer = Samples.Max(Function(s) s.Count)
            Dim Codes(NLoci - 1) As List(Of Integer)
            For k As Integer = 0 To NLoci - 1
                Codes(k) = New List(Of Integer)
            Next
            Dim Genotypes(NPops - 1, MaxNInds - 1, NLoci - 1, 1) As Integer
            Dim IndIDs(NPops - 1, MaxNInds - 1) As String
            Dim PopIDs(NPops - 1) As String, NIndsPerPop(NPops - 1) As Integer
            For i As Integer = 0 To NPops - 1
                NIndsPerPop(i) = Samples(i).Count
                For j As Integer = 0 To MaxNInds - 1
                    For k As Integer = 0 To NLoci - 1
                        Genotypes(i, j, k, 0) = -1
                        Genotypes(i, j, k, 1) = -1
                    Next
                    If j >= NIndsPerPop(i) Then Continue For
                    Dim Comma As Integer = Samples(i)(j).IndexOf(","c)
                    If Comma = -1 Then Return False
                    IndIDs(i, j) = Samples(i)(j).Substring(0, Comma).Trim
                    Dim Fields() As String = Samples(i)(j).Substring(Comma + 1).Split(New Char() {" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
                    If Fields.Length <> NLoci Then Return False
                    For k As Integer = 0 To NLoci - 1
                        Dim Digits As Integer = Fields(k).Length \ 2
                        If (Digits <> 2 AndAlso Digits <> 3) OrElse Fields(k).Length Mod 2 <> 0 Then Return False
                        For c As Integer = 0 To 1
                            Dim Code As Integer = CInt(Integer.Parse(Fields(k).Substring(c * Digits, Digits)))
                            If Code = 0 Then Continue For
                            If Not Codes(k).Contains(Code) Then Codes(k).Add(Code)
                            Genotypes(i, j, k, c) = Codes(k).IndexOf(Code)
                        Next
                    Next
                Next
                PopIDs(i) = IndIDs(i, 0).Split(New Char() {" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)(0)
            Next

            mFileName = strPath
            mID = strLines(0).Trim
            mNPops = NPops
            mNLoci = NLoci
            mLocusIDs = Loci.ToArray
            mPopIDs = PopIDs
            mNIndsPerPop = NIndsPerPop
            mIndIDs = IndIDs
            mGenotypes = Genotypes
            ReDim mNAlleles(NLoci - 1)
            mMaxNAlleles = 0
            For k As Integer = 0 To NLoci - 1
                mNAlleles(k) = Codes(k).Count
                mMaxNAlleles = Math.Max(mMaxNAlleles, mNAlleles(k))
            Next
            ReDim mAlleleIDs(NLoci - 1, mMaxNAlleles - 1)
            For k As Integer = 0 To NLoci - 1
                For a As Integer = 0 To mNAlleles(k) - 1
                    mAlleleIDs(k, a) = Codes(k)(a)
                Next
            Next
            CalculateCountsFrequenciesSampleSizes()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Recounts alleles, sample sizes and frequencies from the genotypes. A fish counts at a locus
    ''' only when both of its copies are known; a frequency is 0 where the sample size is 0.
    ''' </summary>
    Public Sub CalculateCountsFrequenciesSampleSizes()
        ReDim mAlleleCounts(mNPops - 1, mNLoci - 1, mMaxNAlleles - 1)
        ReDim mAlleleFrequencies(mNPops - 1, mNLoci - 1, mMaxNAlleles - 1)
        ReDim mSampleSizes(mNPops - 1, mNLoci - 1)
        For i As Integer = 0 To mNPops - 1
            For k As Integer = 0 To mNLoci - 1
                For j As Integer = 0 To mNIndsPerPop(i) - 1
                    Dim a As Integer = mGenotypes(i, j, k, 0), b As Integer = mGenotypes(i, j, k, 1)
                    If a = -1 OrElse b = -1 Then Continue For
                    mAlleleCounts(i, k, a) += 1
                    mAlleleCounts(i, k, b) += 1
                    mSampleSizes(i, k) += 2
                Next
                If mSampleSizes(i, k) = 0 Then Continue For
                For a As Integer = 0 To mNAlleles(k) - 1
                    mAlleleFrequencies(i, k, a) = mAlleleCounts(i, k, a) / mSampleSizes(i, k)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' The samples as text: a line a population, then a line a fish with its ID and its genotype
    ''' at each locus as allele codes, "112/140", or "-" where an allele is missing.
    ''' </summary>
    Public Function GenotypesToString() As String
        Dim sb As New System.Text.StringBuilder
        sb.Append("".PadRight(PopIDsMaxLength + 4) & vbTab & String.Join(vbTab, mLocusIDs) & vbCrLf)
        For i As Integer = 0 To mNPops - 1
            sb.Append("POP " & mPopIDs(i) & vbCrLf)
            For j As Integer = 0 To mNIndsPerPop(i) - 1
                sb.Append(mIndIDs(i, j).PadRight(PopIDsMaxLength + 4))
                For k As Integer = 0 To mNLoci - 1
                    Dim a As Integer = mGenotypes(i, j, k, 0), b As Integer = mGenotypes(i, j, k, 1)
                    sb.Append(vbTab & If(a = -1, "-", CStr(mAlleleIDs(k, a))) & "/" & If(b = -1, "-", CStr(mAlleleIDs(k, b))))
                Next
                sb.Append(vbCrLf)
            Next
        Next
        Return sb.ToString
    End Function

End Class
