' Holds the settings for a simulation run against one baseline: the mixture size, the number of
' simulations, the sample sizes for each population and locus, and the fishery proportions. Each
' Prepare method shows a modal dialog and, if the user confirms, fills SampleSizesControl in one
' of two ways: it copies the baseline sample sizes, or it calls ReadSampleSizesFromFile.
' ReadFISHERYFile fills FisheryProportionsControl and can overwrite NMixture. NPops and NLoci read
' their counts from Baseline on first use and keep them, so Baseline must be set through the
' constructor before any other member runs. SimulationHeader writes the current settings out as
' text.
Imports kalinowski_library

Public Class CGSISimulationControl

    ''' <summary>
    ''' Supplies the population IDs, counts and empirical sample sizes that every read and copy
    ''' below is checked against or taken from.
    ''' </summary>
    Public Baseline As CBaselineMixture
    ''' <summary>
    ''' Indexed by each population's position in Baseline.PopIDs, not by its line in the file.
    ''' </summary>
    Public FisheryProportionsControl() As Double
    Public FisheryProportionsID As String
    Public FisheryProportionsFile As String
    ''' <summary>
    ''' Sized NPops by NLoci. Counts read from a file are stored doubled, while values copied from
    ''' the baseline are stored as they are.
    ''' </summary>
    Public SampleSizesControl(,) As Integer
    Public SampleSizesID As String
    ''' <summary>
    ''' Chooses which of the two sample-size lines SimulationHeader writes.
    ''' </summary>
    Public SampleSizesSameAsBaseline As Boolean
    ''' <summary>
    ''' The Prepare methods first store the bare file name here. ReadSampleSizesFromFile then
    ''' replaces it with the full path it was given, so after a read it holds the full path.
    ''' </summary>
    Public SampleSizesFile As String
    ''' <summary>
    ''' Only ever set to True in this class, so a choice made in an earlier dialog carries over to
    ''' later runs.
    ''' </summary>
    Public SummaryStats As Boolean
    Public strOutFile As String
    Public UsePop() As Boolean
    Public NMixture As Integer
    Public NSimulations As Integer
    ''' <summary>
    ''' Zero means the count has not been loaded from Baseline yet.
    ''' </summary>
    Private mNPops As Integer
    Private mNLoci As Integer

    ''' <summary>
    ''' Returns the string for the header of the msg text.
    ''' </summary>
    Public Function SimulationHeader(ByVal strTitle As String, ByVal blnTab As Boolean) As String
        ' Both branches write the same fields. With blnTab False, labels are padded to 16 columns
        ' ("Baseline ID" is 11 characters, so 5 spaces follow it) and the title is included. With
        ' blnTab True, labels are followed by a tab and strTitle is not used.
        Dim strHeader As New System.Text.StringBuilder

        If blnTab = False Then
            strHeader.Append("ONCOR Output - " & strTitle & ControlChars.NewLine)
            ' Now is turned into text with the current culture's date and time format.
            strHeader.Append(Now & ControlChars.NewLine)
            strHeader.AppendLine()

            strHeader.Append("Baseline ID".PadRight(16) & Baseline.ID & ControlChars.NewLine)
            strHeader.Append("Baseline file".PadRight(16) & Baseline.FileName & ControlChars.NewLine)
            strHeader.Append("NMixture".PadRight(16) & NMixture & ControlChars.NewLine)
            strHeader.Append("NSimulations".PadRight(16) & NSimulations & ControlChars.NewLine)

            ' Exactly one of these two sample-size lines is written, depending on the flag.
            If SampleSizesSameAsBaseline = True Then
                strHeader.Append("Sample sizes".PadRight(16) & "Same as empirical baseline" & ControlChars.NewLine)
            End If

            If SampleSizesSameAsBaseline = False Then
                strHeader.Append("Sample sizes".PadRight(16) & "From " & SampleSizesFile & ControlChars.NewLine)
            End If

            strHeader.AppendLine()
            strHeader.AppendLine()
        End If

        If blnTab = True Then
            strHeader.Append("ONCOR Output" & ControlChars.NewLine)
            strHeader.Append(Now & ControlChars.NewLine)
            strHeader.AppendLine()

            strHeader.Append("Baseline ID" & ControlChars.Tab & Baseline.ID & ControlChars.NewLine)
            strHeader.Append("Baseline file" & ControlChars.Tab & Baseline.FileName & ControlChars.NewLine)
            strHeader.Append("NMixture" & ControlChars.Tab & NMixture & ControlChars.NewLine)
            strHeader.Append("NSimulations" & ControlChars.Tab & NSimulations & ControlChars.NewLine)

            If SampleSizesSameAsBaseline = True Then
                strHeader.Append("Sample sizes" & ControlChars.Tab & "Same as empirical baseline" & ControlChars.NewLine)
            End If

            If SampleSizesSameAsBaseline = False Then
                strHeader.Append("Sample sizes" & ControlChars.Tab & "From " & SampleSizesFile & ControlChars.NewLine)
            End If

            strHeader.AppendLine()
            strHeader.AppendLine()
        End If

        SimulationHeader = strHeader.ToString

    End Function

    ''' <summary>
    ''' RUNS THE REALISTIC FISHERY SIMULATION.
    ''' </summary>
    Public Function PrepareForRealisticFisherySimulation() As Boolean
        'GET SAMPLE SIZE DATA AND ASSIGN TO FISHERY STRUCTURE
        Dim frmControlDialog As New frmControlRealisticFisherySimulations(Me)
        ' The dialog gets this object through its constructor and reports its result through blnOK
        ' and its radio buttons.
        frmControlDialog.ShowDialog()
        frmONCORMain.Refresh()

        ' On cancel nothing in this object is changed.
        If frmControlDialog.blnOK = False Then
            PrepareForRealisticFisherySimulation = False
            Exit Function
        End If

        If frmControlDialog.blnOK = True Then
            ' Allocates a zeroed array. The same-as-baseline branch replaces it with a clone, and
            ' ReadSampleSizesFromFile allocates its own array again.
            ReDim _
                SampleSizesControl(0 To NPops - 1, 0 To NLoci - 1)

            If frmControlDialog.radSameSampleSizes.Checked = True _
            Then
                SampleSizesSameAsBaseline = True
                ' Clone gives a separate Integer(,) with the same values, so later changes to
                ' SampleSizesControl leave the baseline untouched.
                SampleSizesControl = CType(Baseline.SampleSizes.Clone, Integer(,))
            Else

                SampleSizesSameAsBaseline = False
                SampleSizesFile = Strings_FileNameFromPath(frmControlDialog.ControlOpenFileDialog.FileName)
                ' On a failed read, SampleSizesSameAsBaseline and SampleSizesFile have already
                ' been changed before False is returned.
                If ReadSampleSizesFromFile(frmControlDialog.ControlOpenFileDialog.FileName) = False Then
                    Return False
                End If

            End If

            If frmControlDialog.radSummaryStatistics.Checked = True Then SummaryStats = True

            Return True
        End If

    End Function

    ''' <summary>
    ''' RUNS THE ASSIGNMENT TEST SIMULATION.
    ''' </summary>
    Public Function PrepareForAssignmentTestSimulation() As Boolean
        'GET SAMPLE SIZE DATA AND ASSIGN TO FISHERY STRUCTURE
        Dim frmControlDialog As New frmControlAssignment(Me)
        frmControlDialog.ShowDialog()
        frmONCORMain.Refresh()

        ' Unlike the other two Prepare methods, this one never looks at a summary-statistics
        ' option.
        If frmControlDialog.blnOK = False Then Return False

        ReDim SampleSizesControl(0 To NPops - 1, 0 To NLoci - 1)

        If frmControlDialog.radSameSampleSizes.Checked = True Then
            SampleSizesSameAsBaseline = True
            SampleSizesControl = CType(Baseline.SampleSizes.Clone, Integer(,))
        Else
            SampleSizesSameAsBaseline = False
            SampleSizesFile = Strings_FileNameFromPath(frmControlDialog.ControlOpenFileDialog.FileName)
            If ReadSampleSizesFromFile(frmControlDialog.ControlOpenFileDialog.FileName) = False Then Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Asks user for the number of fish to sample
    ''' </summary>
    Public Function AskUserForNMixture() As Integer
        ' The loop repeats until CInt accepts the text. An empty reply, which InputBox also
        ' returns on Cancel, makes CInt throw and so brings up the message. CInt rounds "2.5" to
        ' 2, and zero or negative numbers are accepted as they are.
        Dim intNMixture As Integer

        'GET NMIXTURE FROM USER
        Do While True
            Try
                intNMixture = CInt(InputBox("How many fish do you want to sample from the FISHERY?"))
            Catch
                Dim response As DialogResult = MessageBox.Show( _
                    "That is not a valid number.", "ONCOR", _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

                ' Leaving here returns 0, the Integer default, and leaves NMixture as it was.
                If response = DialogResult.Cancel Then Exit Function

                Continue Do
            End Try

            Exit Do
        Loop

        NMixture = intNMixture
        Return NMixture

    End Function

    ''' <summary>
    ''' Uses the same retry loop as AskUserForNMixture but stores the result in NSimulations.
    ''' Cancelling the message returns 0 and leaves the field unchanged.
    ''' </summary>
    Public Function AskUserForNSimulations() As Integer
        Dim intNSimulations As Integer

        'GET NSIMULATIONS FROM USER
        Do While True
            Try
                intNSimulations = CInt(InputBox("How many SAMPLES do you want to simulate?"))
            Catch
                Dim response As DialogResult = MessageBox.Show( _
                    "That is not a valid number.", "ONCOR", _
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

                If response = DialogResult.Cancel Then Exit Function

                Continue Do
            End Try

            Exit Do
        Loop

        NSimulations = intNSimulations
        Return intNSimulations

    End Function

    Public Function PrepareFor100PercentSimulation() As Boolean
        ' This dialog gets Baseline and the control object through properties rather than through
        ' its constructor.
        Dim frmControlTestDialog As New frmControl100PercentSimulations
        frmControlTestDialog.Baseline = Baseline
        frmControlTestDialog.Control = Me
        frmControlTestDialog.ShowDialog()
        frmONCORMain.Refresh()

        If frmControlTestDialog.blnOK = False Then
            PrepareFor100PercentSimulation = False
        Else
            ReDim SampleSizesControl(0 To NPops - 1, 0 To NLoci - 1)

            If frmControlTestDialog.radSameSampleSizes.Checked = True Then
                'Copy the baseline sample sizes to the control sample sizes
                Dim SampleSizesBaseline(,) As Integer = Baseline.SampleSizes
                ' Copies element by element rather than cloning. The inner bound reads
                ' Baseline.NLoci directly, which NLoci caches on first use.
                Dim CPops, CLoci As Integer

                SampleSizesSameAsBaseline = True
                For CPops = 0 To NPops - 1
                    For CLoci = 0 To Baseline.NLoci - 1
                        SampleSizesControl(CPops, CLoci) = SampleSizesBaseline(CPops, CLoci)
                    Next
                Next
            Else
                'Get the sample sizes
                SampleSizesSameAsBaseline = False
                ' As in the other Prepare methods, the full path comes from the open-file dialog.
                SampleSizesFile = Strings_FileNameFromPath(frmControlTestDialog.ControlOpenFileDialog.FileName)
                If ReadSampleSizesFromFile(frmControlTestDialog.ControlOpenFileDialog.FileName) = False Then
                    Return False
                End If
            End If

            ' As in the realistic-fishery path, this can only switch summary statistics on.
            If frmControlTestDialog.radSummaryStatistics.Checked = True Then SummaryStats = True

            Return True
        End If
    End Function

    Public ReadOnly Property NPops() As Integer
        Get

            ' For an Integer, comparing with Nothing means comparing with 0, so a zero count is
            ' read again on every call. Once it is nonzero, the cached count is kept even if
            ' Baseline is later replaced.
            If mNPops = Nothing Then mNPops = Baseline.NPops

            Return mNPops
        End Get
    End Property

    ''' <summary>
    ''' RETURNS THE NUMBER OF LOCI IN THE ACTIVE SET.
    ''' </summary>
    Public ReadOnly Property NLoci() As Integer
        Get
            ' Cached the same way as NPops, so a later change to Baseline's locus count is not
            ' seen here.
            If mNLoci = Nothing Then
                mNLoci = Baseline.NLoci
            End If

            NLoci = mNLoci
        End Get
    End Property

    ''' <summary>
    ''' READ THE FISHERY MIXTURE COMPOSITION FROM A FISHERY FILE
    ''' </summary>
    Public Function ReadFISHERYFile(ByVal strPath As String) As Boolean

        ' Expected layout: the first line is an ID, then one line per baseline population giving a
        ' name and then a proportion. Lines past NPops + 1 are never read.
        Dim strData() As String
        ' Allocated before the file is opened, so a failed open still leaves a zeroed array of the
        ' right size.
        ReDim FisheryProportionsControl(0 To Baseline.NPops - 1)

        'IF WE COULD NOT OPEN THIS FILE...
        If Files_ReadArrayFromFilePath(strPath, strData) = False Then Exit Function

        FisheryProportionsID = strData(0)
        Dim CPops, PopNumber As Integer
        'GET DATA OUT OF RAW STRING AND ASSIGN TO CONTROL STRUCTURE
        For CPops = 0 To Baseline.NPops - 1
            Dim Temp As String
            Try
                ' Asking for a line past the end of strData throws, and that is reported as the
                ' file being too short.
                Temp = strData(CPops + 1)
            Catch

                MessageBox.Show( _
                    "There was a problem trying to read the stock proportions " & _
                    "in the fishery file. There doesn't seem " & _
                    "to be enough lines in the file.", "ONCOR - Read sample sizes from file", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End Try

            Dim strName As String
            Try
                ' Strings_GetNextString is called on Temp twice. The first result is taken as the
                ' population name and the second is parsed as the proportion.
                Strings_GetNextString(Temp, strName, "TAB", "SPACE")
            Catch
                ' There is no return here, so the read goes on. The lookup that follows decides
                ' whether it stops.
                MessageBox.Show( _
                    "There was a problem reading the population name in line " & (CPops + 1) & _
                    ". The file was not opened.", "", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

            Try
                ' Matching is exact and case-sensitive, and lines may come in any order. A name
                ' that appears twice overwrites its earlier value, and the population it pushed
                ' out of the file keeps 0.
                PopNumber = Array.IndexOf(Of String)(Baseline.PopIDs, strName)
                If PopNumber = -1 Then
                    MessageBox.Show("There was a problem matching the population name '" & strName & "' in the mixture file with a population name in the baseline." & ControlChars.NewLine & "The line number for this problem is " & CPops + 1, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            Catch
                MessageBox.Show("There is some kind of error in line " & CPops + 1 & " of the file.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End Try

            Dim strMixture As String
            Try

                Strings_GetNextString(Temp, strMixture, "TAB", "SPACE")

                ' CDbl parses with the current culture, so the decimal separator must match the
                ' system settings.
                Dim dblMixture As Double = CDbl(strMixture)
                FisheryProportionsControl(PopNumber) = dblMixture
            Catch
                MessageBox.Show("There was a problem reading the mixture proportion associated with " & strName & "." & ControlChars.NewLine & ControlChars.NewLine & "The file was not opened.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End Try


        Next

        'CHECK VALIDITY OF MIXTURE
        Dim dblMixtureSum As Double
        ' A sum of 0 also passes the whole-number check below, and it leaves NMixture unchanged.
        For CPops = 0 To Baseline.NPops - 1
            dblMixtureSum = dblMixtureSum + FisheryProportionsControl(CPops)
        Next
        ' The proportions must add up to a whole number, up to rounding (0.7 + 0.2 + 0.1 gives
        ' 0.99999999999999989). A sum of 1 is read as fractions and leaves NMixture unchanged. A
        ' sum of 2 or more is read as fish counts and becomes NMixture; for example, counts of
        ' 50, 30 and 20 set NMixture to 100.
        If Math.Abs(dblMixtureSum - Math.Round(dblMixtureSum)) > 0.0001 Then
            MessageBox.Show("The mixture proportions in a FISHERY file must sum to 1.0 or some other integer.", "ONCOR", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        Else
            If dblMixtureSum >= 2 Then NMixture = CInt(dblMixtureSum)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads sample sizes from a file.
    ''' </summary>
    Public Function ReadSampleSizesFromFile(ByVal strPath As String) As Boolean

        ' Expected layout: an ID line, then one line per population with a name followed by either
        ' SAME, one count, or NLoci counts.
        Dim strData() As String
        Dim CPops, CActivelocus As Integer, PopPosition As Integer
        ' Marks which baseline positions received a line. The check after the loop uses it to
        ' catch names that are missing or repeated.
        Dim blnPopFound(0 To NPops - 1) As Boolean
        ' Allocates a fresh zeroed array, so values from an earlier read or copy are discarded
        ' even if this read fails.
        ReDim SampleSizesControl(0 To NPops - 1, 0 To NLoci - 1)
        Dim BaselineSample(,) As Integer = Baseline.SampleSizes
        'IF WE COULD NOT OPEN THIS FILE...
        If Files_ReadArrayFromFilePath(strPath, strData) = False Then
            ReadSampleSizesFromFile = False
            Exit Function
        End If

        'GET DATA OUT OF RAW STRING AND ASSIGN TO CONTROL STRUCTURE
        SampleSizesID = strData(0)
        ' Overwrites the bare file name the calling Prepare method stored.
        SampleSizesFile = strPath

        For CPops = 0 To NPops - 1
            Dim Temp As String
            Dim strName As String
            Try
                Temp = strData(CPops + 1)
            Catch
                MessageBox.Show("There was a problem trying to read the SAMPLE SIZE file. There doesn't seem to be enough lines in the file.", "ONCOR - Read sample sizes from file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ReadSampleSizesFromFile = False
                Exit Function
            End Try

            Try
                Strings_GetNextString(Temp, strName, "TAB", "SPACE")
            Catch
                MessageBox.Show("There was a problem reading the population name in line " & (CPops + 1) & ". The file was not opened.", "ONCOR - Read sample sizes from file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Try
                PopPosition = Array.IndexOf(Baseline.PopIDs, strName)
                If PopPosition = -1 Then
                    MessageBox.Show("There was a problem matching the population name '" & strName & "' in the sample size file with a population name in the baseline." & ControlChars.NewLine & "The line number for this problem is " & CPops + 1, "ONCOR - Read Sample Sizes", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ReadSampleSizesFromFile = False
                    Exit Function
                End If
            Catch
                MessageBox.Show("There is some kind of error in line " & CPops + 1 & " of the file.", "ONCOR - Read sample sizes from file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ReadSampleSizesFromFile = False
                Exit Function
            End Try

            'CHECK FOR REPEATED POPS
            blnPopFound(PopPosition) = True

            Dim strSampleSize As String
            Try
                Strings_GetNextString(Temp, strSampleSize, "TAB", "SPACE")

                'Deal with "SAME" option
                If UCase(strSampleSize) = "SAME" Then

                    For CActivelocus = 0 To NLoci - 1
                        SampleSizesControl(PopPosition, CActivelocus) = BaselineSample(PopPosition, CActivelocus)
                    Next

                Else
                    ' Split with no arguments breaks the text on whitespace. For example, with
                    ' NLoci = 3, "10 12 8" stores 20, 24 and 16, and "10" alone stores 20 for
                    ' every locus.
                    Dim Chunks() As String = strSampleSize.Split
                    Select Case Chunks.Length
                        ' When NLoci is 1 this case matches first, which gives the same result as
                        ' the per-locus case.
                        Case 1
                            For CActivelocus = 0 To NLoci - 1
                                SampleSizesControl(PopPosition, CActivelocus) = 2 * CInt(Chunks(0))
                            Next
                        Case NLoci
                            For CActivelocus = 0 To NLoci - 1
                                SampleSizesControl(PopPosition, CActivelocus) = 2 * CInt(Chunks(CActivelocus))
                            Next
                        Case Else
                            MessageBox.Show("There was an error trying to read the sample sizes for " & strName & _
                                ". It seems that you want to specify a sample size for every locus" & _
                                ", but there doesn't seem to be the correct number of sample sizes." & _
                                ControlChars.NewLine & ControlChars.NewLine & "The file was not opened.", "ONCOR - Read sample sizes from file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Return False
                    End Select
                End If

            Catch
                MessageBox.Show("There was a problem reading the sample size(s) for " & strName & "." & ControlChars.NewLine & ControlChars.NewLine & "The file was not opened.", "ONCOR - Read sample sizes from file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ReadSampleSizesFromFile = False
                Exit Function
            End Try


        Next

        'VERIFY THAT ALL POPULATIONS ARE REPRESENTED
        For CPops = 0 To NPops - 1
            If blnPopFound(CPops) = False Then
                MessageBox.Show("There does not seem to be a sample size provided for " & Baseline.PopIDs(CPops) & " ." & ControlChars.NewLine & ControlChars.NewLine & "The file was not opened.", "ONCOR - Read sample sizes from file", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ReadSampleSizesFromFile = False
                Exit Function
            End If
        Next

        'TIDY UP
        SampleSizesSameAsBaseline = False

        ReadSampleSizesFromFile = True

    End Function

    ''' <summary>
    ''' Only stores the reference. NPops and NLoci are still uncached and are read from Baseline on
    ''' first use.
    ''' </summary>
    Public Sub New(ByRef mmBaseline As CBaselineMixture)
        Baseline = mmBaseline
    End Sub
End Class
