''' <summary>
''' Estimates mixture proportions either by the GEM update or by a conditional-gradient search on
''' the square roots of the proportions.
''' </summary>
Module MixtureAnalysis
    'This procedure estimates the proportions in a mixture based on provided allele frequency estimates and data in the mixture
    Function MixtureAnalysis_EstimateMixtureProportions(ByRef BaselineAndMixture As CBaselineMixture) As Double()
        'Checks if any population has no sample at a locus
        Dim Locus, pop As Integer
        For Locus = 0 To BaselineAndMixture.NLoci - 1
            For pop = 0 To BaselineAndMixture.NPops - 1
                ' The first zero sample size ends the scan, and GEM then runs over every
                ' population and locus.
                If (BaselineAndMixture.SampleSizes(pop, Locus) = 0) Then
                    Return MixturesAnalysis_GEMProportions(BaselineAndMixture)
                End If
            Next pop
        Next Locus
        ' With every population typed at every locus, the conditional-gradient search is used.
        Return MixturesAnalysis_CG_EstimateProportions(BaselineAndMixture)

    End Function

    Function MixturesAnalysis_GEMProportions(ByVal BaselineAndMixture As CBaselineMixture) As Double()
        Dim k, m, Iteration As Integer
        Dim a, b As Integer
        Dim Term As Double
        Dim G, LOOKGOOD As Double
        Dim AlleleCount As Single
        Dim pop, locus As Integer
        Dim individual, FreqChecker, Checker As Integer
        Dim ProbDis(), ProbMix() As Double
        Dim SumProbDis As Double
        Dim NumberOfIndividuals As Integer = BaselineAndMixture.NMixture  'Number of Individuals in the mixture
        Dim NumberOfPopulations As Integer = BaselineAndMixture.NPops 'Number of Populations in the baseline
        Dim NumberOfLoci As Integer = BaselineAndMixture.NLoci
        Dim NumberOfAlleles() As Integer = BaselineAndMixture.NAlleles
        ' Sized to the widest locus so one buffer serves every locus. New frequencies for a
        ' population and locus collect here and are written back only after every allele is done,
        ' so each allele's update reads the previous pass's frequencies.
        Dim MarginalProbGenotypes(BaselineAndMixture.MaxNAlleles - 1) As Double
        ReDim ProbDis(NumberOfPopulations - 1)
        ReDim ProbMix(NumberOfPopulations - 1)
        Dim DataMissing(,) As Boolean = BaselineAndMixture.DataMissing
        Dim ProbD(,) As Double
        Dim ProbGenotypes(,) As Double
        For pop = 0 To NumberOfPopulations - 1
            ' Uniform start. With 4 populations each begins at 0.25.
            ProbDis(pop) = 1 / NumberOfPopulations
        Next pop
        ' ReDim without Preserve allocates a fresh zeroed array. Slots past NAlleles(locus) stay
        ' 0, and every slot inside that range is set just below.
        ReDim BaselineAndMixture.AlleleFrequenciesEstimated(NumberOfPopulations - 1, NumberOfLoci - 1, BaselineAndMixture.MaxNAlleles - 1)

        For pop = 0 To NumberOfPopulations - 1
            For locus = 0 To NumberOfLoci - 1
                If (DataMissing(pop, locus)) Then
                    For k = 0 To NumberOfAlleles(locus) - 1
                        ' Pairs flagged as missing start from uniform frequencies. With 5 alleles
                        ' each starts at 0.2.
                        BaselineAndMixture.AlleleFrequenciesEstimated(pop, locus, k) = 1 / NumberOfAlleles(locus)
                    Next k
                Else
                    For k = 0 To NumberOfAlleles(locus) - 1
                        ' Pairs with data take the baseline's own estimates, (count + 1/a) / (n +
                        ' 1) as in the RM probabilities, and the update loop below rewrites only
                        ' pairs flagged as missing.
                        BaselineAndMixture.AlleleFrequenciesEstimated(pop, locus, k) = BaselineAndMixture.AlleleFrequencies_NonZero(pop, locus, k)
                    Next k
                End If
            Next locus
        Next pop

        Do
            ProbD = BaselineAndMixture.ProbabilityMultilocusGenotypesFromBaseline("RM")
            ProbGenotypes = BaselineAndMixture.ProbabilityMultilocusGenotypeInMixture(ProbDis, ProbD)
            ' G collects the largest, over populations, of the sum over individuals of ProbD(i,
            ' pop) / Term. At a fixed point of the proportion update every one of these sums
            ' equals the number of individuals.
            G = 0
            For pop = 0 To NumberOfPopulations - 1
                LOOKGOOD = 0
                For individual = 0 To NumberOfIndividuals - 1
                    Term = 0
                    For m = 0 To NumberOfPopulations - 1
                        Term = Term + ProbDis(m) * ProbD(individual, m)
                    Next m
                    ' An individual whose genotype has zero probability under every population is
                    ' left out instead of dividing by zero.
                    If Term > 0 Then
                        LOOKGOOD = LOOKGOOD + (ProbD(individual, pop) / Term)
                    End If
                Next individual
                If LOOKGOOD > G Then
                    G = LOOKGOOD
                End If
            Next pop
            ' When the proportions sum to one and every individual has Term > 0, the
            ' proportion-weighted mean of the per-population sums is exactly N, so G is never
            ' below N and this score is at most 100. It exceeds 99 only when G < N + ln(100/99),
            ' about N + 0.01005. With N = 200, every population's sum must fall below about
            ' 200.01.
            LOOKGOOD = Math.Exp(NumberOfIndividuals - G) * 100
            If LOOKGOOD > 99 Then
                Exit Do
            End If
            For pop = 0 To NumberOfPopulations - 1
                ProbMix(pop) = 0
                For individual = 0 To NumberOfIndividuals - 1
                    ProbMix(pop) = ProbMix(pop) + ProbGenotypes(individual, pop)
                Next individual
                ProbMix(pop) = ProbMix(pop) / NumberOfIndividuals
            Next pop
            For pop = 0 To NumberOfPopulations - 1
                For locus = 0 To NumberOfLoci - 1
                    If (DataMissing(pop, locus)) Then
                        For FreqChecker = 0 To NumberOfAlleles(locus) - 1
                            SumProbDis = 0
                            For individual = 0 To NumberOfIndividuals - 1
                                ' a and b index the frequency array directly, so they must lie in
                                ' 0 to NAlleles(locus) - 1.
                                a = BaselineAndMixture.MixtureGenotypes(individual, locus, 0)
                                b = BaselineAndMixture.MixtureGenotypes(individual, locus, 1)
                                AlleleCount = 0
                                ' AlleleCount is half the number of copies of allele FreqChecker.
                                ' A homozygote gives 1, a heterozygote 0.5 and an individual
                                ' without the allele 0.
                                If (a = FreqChecker) Then
                                    AlleleCount = AlleleCount + 0.5
                                End If
                                If (b = FreqChecker) Then
                                    AlleleCount = AlleleCount + 0.5
                                End If
                                If (AlleleCount = 0) Then
                                    GoTo SkipIN
                                End If
                                ' Hardy-Weinberg genotype probability. p^2 for a homozygote, 2pq
                                ' for a heterozygote. With p = 0.2 and q = 0.3 a heterozygote
                                ' gives 0.12.
                                If a = b Then
                                    G = (BaselineAndMixture.AlleleFrequenciesEstimated(pop, locus, a) ^ 2)
                                End If
                                If a <> b Then
                                    G = 2 * BaselineAndMixture.AlleleFrequenciesEstimated(pop, locus, a) * BaselineAndMixture.AlleleFrequenciesEstimated(pop, locus, b)
                                End If
                                G = G * ProbDis(pop)
                                LOOKGOOD = 0
                                For Checker = 0 To NumberOfPopulations - 1
                                    If a = b Then
                                        LOOKGOOD = LOOKGOOD + (ProbDis(Checker) * (BaselineAndMixture.AlleleFrequenciesEstimated(Checker, locus, a) ^ 2))
                                    End If
                                    If a <> b Then
                                        LOOKGOOD = LOOKGOOD + ProbDis(Checker) * 2 * BaselineAndMixture.AlleleFrequenciesEstimated(Checker, locus, a) * BaselineAndMixture.AlleleFrequenciesEstimated(Checker, locus, b)
                                    End If
                                Next Checker
                                Term = G / LOOKGOOD
                                SumProbDis = SumProbDis + AlleleCount * Term
SkipIN:
                            Next individual
                            ' Dividing by ProbMix(pop) and then by N normalises by the expected
                            ' number of individuals from this population. With N = 100 and ProbMix
                            ' = 0.25 the expected allele count is divided by 25.
                            SumProbDis = SumProbDis / ProbMix(pop)
                            SumProbDis = SumProbDis / NumberOfIndividuals
                            MarginalProbGenotypes(FreqChecker) = SumProbDis
                        Next FreqChecker
                        ' Written back only after every allele of the locus is computed, so no
                        ' update inside the locus sees a partly updated set.
                        For FreqChecker = 0 To NumberOfAlleles(locus) - 1
                            BaselineAndMixture.AlleleFrequenciesEstimated(pop, locus, FreqChecker) = MarginalProbGenotypes(FreqChecker)
                        Next FreqChecker
                    End If
                Next locus
            Next pop
            For pop = 0 To NumberOfPopulations - 1
                ' Proportions are replaced only after the frequency update, which used the
                ' previous pass's proportions.
                ProbDis(pop) = ProbMix(pop)
            Next pop

            Iteration = Iteration + 1
            ' After 10000 passes the last ProbMix is returned as it stands, with no failure
            ' marker.
            If Iteration > 10000 Then
                Exit Do
            End If
        Loop

        MixturesAnalysis_GEMProportions = ProbMix

    End Function

    ''' <summary>
    ''' Works on square roots of the proportions. Each P is recovered as g^2 / sum(g^2), which keeps
    ''' every proportion nonnegative and the total at one. On failure a one-element array holding -1
    ''' is returned; on success the array has NPops elements.
    ''' </summary>
    Function MixturesAnalysis_CG_EstimateProportions(ByRef BaselineAndMixture As CBaselineMixture) As Double()

        'Estimate proportions from a single mixture sample given allele frequency estimates
        'from a reference sample (baseline populations) and for MSY or MNT mixture data
        'Based on the conditional gradient method of Jorde and Ryman (2007)
        Dim iter As Integer
        Dim GPAtemp As Double
        Dim n, k As Integer  'loop variables
        Dim ProbGenotypes(,) As Double
        Dim NumberOfIndividuals As Integer = BaselineAndMixture.NMixture
        Dim NumberOfStocks As Integer = BaselineAndMixture.NPops
        Dim s_vector() As Double
        Dim PreviousLambda As Integer
        Dim P_vector(NumberOfStocks - 1) As Double
        Dim s_vector_temp() As Double
        Dim beta As Double
        Dim new_g_function_eval() As Double
        ReDim s_vector(NumberOfStocks - 1)
        Dim sum_s_vector As Double
        Dim lambda As Double
        Dim epsilon_vector_temp(NumberOfStocks - 1) As Double
        Dim new_g_vector(NumberOfStocks - 1) As Double
        Dim sum_new_g As Double

        'the initial condition for P corresponds to the equally distributed prior state estimate
        'for the proportions. (P vector corresponds to P^( k ) in Jorde and Ryman (2007)
        For n = 0 To NumberOfStocks - 1
            P_vector(n) = 1 / NumberOfStocks
        Next n
        ProbGenotypes = BaselineAndMixture.ProbabilityMultilocusGenotypesFromBaseline("RM") 'A(i, j), the probability of fish i's genotype in population j
Step2:
        s_vector_temp = MixturesAnalysis_CG_s_tilde(NumberOfIndividuals, NumberOfStocks, P_vector, ProbGenotypes) 'Find s_tilde vector = descent direction in Jorde and Ryman (2007)
        s_vector = s_vector_temp
        sum_s_vector = 0
        For n = 0 To NumberOfStocks - 1
            sum_s_vector = sum_s_vector + (s_vector_temp(n)) ^ 2
        Next

        ' PreviousLambda is a shrink exponent, and the step is scaled by 0.99 ^ PreviousLambda.
        ' After 10 retries the step is about 0.904 of lambda.
        PreviousLambda = 0
        ' A return of -1 is the failure signal from lambda_opt and sends control to abort1.
        lambda = MixturesAnalysis_CG_lambda_opt(NumberOfIndividuals, NumberOfStocks, P_vector, s_vector, ProbGenotypes)
        'find largest lambda = stepsize in algorythm in Jorde and Ryman (2007) that provides a positive P vector
        If lambda = -1 Then    'this only occurs if there are problems in the calculations (in Visual Basic)
            GoTo abort1
        End If
Step3_4:
        ' lambda value qualifies for step 3 and is now tested
        For n = 0 To NumberOfStocks - 1
            epsilon_vector_temp(n) = System.Math.Sqrt(P_vector(n))
        Next n
Step3:
        For n = 0 To NumberOfStocks - 1
            new_g_vector(n) = epsilon_vector_temp(n) + (0.99) ^ (PreviousLambda) * lambda * s_vector(n) 'equation (19) in Jorde and Ryman (2007).
        Next n
        ' k counts passes since the last restart. When it reaches NStocks the search direction is
        ' rebuilt from the plain gradient at Step2.
        k = 1
        sum_new_g = 0
        For n = 0 To NumberOfStocks - 1
            'Calculate P vector by using equation (19) in Jorde and Ryman (2007).
            'This is Step 4 in Jorde and Ryman (2007)
            sum_new_g = sum_new_g + (new_g_vector(n)) ^ 2
        Next n

        For n = 0 To NumberOfStocks - 1
            P_vector(n) = ((new_g_vector(n))) ^ 2 / sum_new_g
            If P_vector(n) < 0 Then       'if one of the new allele frequencies are negative, then discard 
                'this value of lambda, and try a new one.
                PreviousLambda = PreviousLambda + 1  'update the (lambda index)
                GoTo Step3          'go get new lambda value based on a new (lambda index)
            End If
Step5:
        Next n
        While True
        ' The shrink exponent restarts at zero for each new direction.
        PreviousLambda = 0      'set the lambda index to zero (as it is based on the previous lambda values)
        new_g_function_eval = MixturesAnalysis_CG_s_tilde(NumberOfIndividuals, NumberOfStocks, P_vector, ProbGenotypes) 'g vector, used only to
        'calculate the beta coefficient defined at the bottom of page 471 in Jorde and Ryman (2007)
        sum_new_g = 0
        For n = 0 To NumberOfStocks - 1
            sum_new_g = sum_new_g + (new_g_function_eval(n)) ^ 2
        Next n
        ' Ratio of squared gradient norms, new over old. It sets how much of the previous
        ' direction is kept.
        beta = sum_new_g / sum_s_vector  'the beta value in Jorde and Ryman (2007)
        For n = 0 To NumberOfStocks - 1
            'this calculates the conjugate direction
            'taking into account that lambda_opt has already been chosen to find the
            'largest step
            s_vector(n) = new_g_function_eval(n) + beta * s_vector(n)
            'equation (22) in Jorde and Ryman (2007)
        Next n
        ' Keeps the new squared norm and gradient as the old ones for the next pass.
        sum_s_vector = sum_new_g  'store g_k-1_dot_g_k-1, which is used in the next iteration
        s_vector_temp = new_g_function_eval   ' get ready to repeat here too.
        lambda = MixturesAnalysis_CG_lambda_opt(NumberOfIndividuals, NumberOfStocks, P_vector, s_vector, ProbGenotypes)
        'find new stepsize lambda which provides a positive allele frequency value:
        If lambda = -1 Then
            GoTo abort1
        End If
        ' The base point is kept, as at Step3_4, so a retry does not start from rejected values.
        For n = 0 To NumberOfStocks - 1
            epsilon_vector_temp(n) = System.Math.Sqrt(P_vector(n))
        Next n

Step2a:
        'same as the Step3_4 above (i.e. the first iteration in step two.)
        While True
            sum_new_g = 0
            For n = 0 To NumberOfStocks - 1
                new_g_vector(n) = epsilon_vector_temp(n) + (0.99) ^ (PreviousLambda) * lambda * s_vector(n)
                ' equation (19) in Jorde and Ryman (2007) in here to get new allele frequencies
                sum_new_g = sum_new_g + (new_g_vector(n)) ^ 2
            Next n

Step3a:
            For n = 0 To NumberOfStocks - 1
                P_vector(n) = ((new_g_vector(n))) ^ 2 / sum_new_g
Step4a:
                ' Uses <= 0, so a proportion that reaches exactly zero also forces a smaller step.
                ' After 1000 shrinks the factor 0.99 ^ 1000 is about 4.3E-5, and the search gives
                ' up with the failure result.
                If P_vector(n) <= 0 Then
                    PreviousLambda = PreviousLambda + 1
                    If PreviousLambda <= 1000 Then
                        GoTo Step2a
                    Else
                        GoTo abort1
                    End If
                End If
            Next
            Exit While
        End While
        'this part of code does not relate to identification of the point P_vector
        'which extremizes g_(P_vector) it is only used for keeping track of the value
        'of g_(P_vector), which is a log likelihood enhancement. (gpa_function is
        'proportional to the LL, adding only a constant.)
        iter = iter + 1
        ' Same stopping score as the GEM loop. Above 99, Exit While reaches last1 and the current
        ' P_vector is returned.
        GPAtemp = MixturesAnalysis_CG_gpa_function(NumberOfIndividuals, NumberOfStocks, P_vector, ProbGenotypes)
        If GPAtemp > 99 Then
            Exit While     'goes to the end of this subroutine
        End If
        'the next lines of code test if the gpa_function value is still increasing
        If iter <= 2000 Then  'set number of outer iterations to 2000
            If k >= NumberOfStocks Then
                GoTo Step2    'this is to replace P with the current P.
            Else
                k = k + 1
            End If
        Else
            ' Unlike the GEM loop, running out of iterations returns the -1 failure array instead
            ' of the last estimate.
            GoTo abort1  'abort if 2000 iterations were not successful
        End If
        End While
        GoTo last1
abort1:
        ReDim P_vector(0)
        P_vector(0) = -1
        MixturesAnalysis_CG_EstimateProportions = P_vector
        Exit Function
last1:
        MixturesAnalysis_CG_EstimateProportions = P_vector
        Exit Function

    End Function
    ''' <summary>
    ''' The same statistic as the GEM stopping test, exp(N - largest sum) * 100. GPAmax starts at 0,
    ''' and every sum is nonnegative.
    ''' </summary>
    Private Function MixturesAnalysis_CG_gpa_function(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef P() As Double, ByVal ProbGenotypes(,) As Double) As Double
        'MixturesAnalysis_CG_gpa_function finds the evaluation GPA of the function
        Dim pop As Integer
        Dim individual As Integer
        Dim expectation As Double
        Dim GPAmax As Double
        Dim expectationK As Double
        Dim totalind As Integer  'loop variables
        For pop = 0 To NStocks - 1
            expectationK = 0
            For individual = 0 To NInds - 1
                expectation = 0
                For totalind = 0 To NStocks - 1  'sum over all populations
                    'calculate the expectation of population pop to each individual individual...
                    expectation = expectation + P(totalind) * ProbGenotypes(individual, totalind)
                Next totalind
                If expectation > 0 Then
                    expectationK = expectationK + ProbGenotypes(individual, pop) / expectation
                End If
            Next individual
            If expectationK > GPAmax Then
                GPAmax = expectationK
            End If
        Next pop
        'this part calculates the maximum
        'the maximum sets the value to be subtracted so that the numbers are not too large
        'i.e. you pick a value in the logarithm scale that is small
        MixturesAnalysis_CG_gpa_function = Math.Exp(NInds - GPAmax) * 100
    End Function

    ''' <summary>
    ''' The first try is the Newton step -b1/b2 on the log-likelihood along the line. If that does
    ''' not raise the support, the step becomes the smaller positive root of b1 + b2*lambda +
    ''' b3*lambda^2/2 = 0. Only a strict increase over the starting support is accepted.
    ''' </summary>
    Private Function MixturesAnalysis_CG_lambda_opt(ByVal NInds As Integer, ByVal NStocks As Integer, ByVal P() As Double, ByVal delta() As Double, ByVal ProbGenotypes(,) As Double) As Double
        'MixturesAnalysis_CG_lambda_opt gets stepsize lambda_opt that will provide the largest
        'change from s_vector vector. The indexing for lambda_opt is defined as follows:
        'if lambda = 1            ok preliminary stepsize
        'if lambda = 2     before lambda = 2 falls out (i.e. at least one P(j) is negative)
        'if lambda = 3      before lamda = 3 falls out (i.e a parabola is fitted to g and
        '                 the lambda value for the minima of this parabola provides a
        '                 P vector with positive values.)
        'if lambda = -1         problems encountered at subroutine computation
        'delta a descent vector, P a probability aray, distance is the estimate of how far
        'the search is to extend.
        On Error GoTo Abort
        Dim Step1, Step2, Step3, Step4, Step5 As Double
        Dim Step6sup As Double
        Dim Step6 As Double
        Dim found, s As Double
        Dim pop As Integer
        Dim epsilon_vector(NStocks - 1) As Double
        Dim norm_squared_gamma_vector As Double
        Dim point_to_evaluate(NStocks - 1) As Double
        Dim vector_to_evaluate(NStocks - 1) As Double
        Dim vector_to_evaluate1(NInds - 1), vector_to_evaluate2(NInds - 1) As Double
        'initiate step 1
        'the initial lamda value is set on 1, provided that this point satisfies the
        'constraints. Note that a higher lambda can always be tried later (page 472 in
        'Jorde and Ryman (2007)
        Step1 = MixturesAnalysis_Support(NInds, NStocks, P, ProbGenotypes)
        ' Calculate_wvt adds into w, v and t, so they must start at zero. The arrays from the Dim
        ' statements above and the local Step6sup are fresh on every call.
        MixturesAnalysis_CG_Calculate_wvt(NInds, NStocks, vector_to_evaluate1, vector_to_evaluate2, Step6sup, delta, P, ProbGenotypes)
        Step2 = MixturesAnalysis_CG_b1_function(NInds, NStocks, vector_to_evaluate1, vector_to_evaluate2, Step6sup, P, delta, ProbGenotypes)
        Step3 = MixturesAnalysis_CG_b2_function(NInds, NStocks, vector_to_evaluate1, vector_to_evaluate2, Step6sup, P, delta, ProbGenotypes)
        Step4 = -(Step2 / Step3)
        norm_squared_gamma_vector = 0
        'change exponent when performing calculations
        For pop = 0 To NStocks - 1
            epsilon_vector(pop) = System.Math.Sqrt(P(pop))
            point_to_evaluate(pop) = epsilon_vector(pop) + Step4 * delta(pop)

            norm_squared_gamma_vector = norm_squared_gamma_vector + (point_to_evaluate(pop)) ^ 2
        Next pop
        For pop = 0 To NStocks - 1
            vector_to_evaluate(pop) = (point_to_evaluate(pop)) ^ 2 / norm_squared_gamma_vector
        Next pop
        'Next line evaluate b_not_function for vector_to_evaluate, called Step5
        Step5 = MixturesAnalysis_Support(NInds, NStocks, vector_to_evaluate, ProbGenotypes)
        If (Step5 > Step1) Then
            'if Step5 index is better than Step1 index....
            MixturesAnalysis_CG_lambda_opt = Step4
            'return, a stepsize has been found that provides larger change to
            Exit Function
        End If
2:                                  'the parabola
        Step6 = MixturesAnalysis_CG_b3_function(NInds, NStocks, vector_to_evaluate1, vector_to_evaluate2, Step6sup, P, delta, ProbGenotypes)
        ' A real root exists only when the discriminant is positive. Otherwise the call ends with
        ' -1.
        If (Step3 ^ 2 - 2 * Step2 * Step6) > 0 Then
            found = (-Step3 + (Step3 ^ 2 - 2 * Step2 * Step6) ^ (1 / 2)) / (Step6)
            ' find zero points for this parabola. found is + solution of zeros of parabola.

            s = (-Step3 - (Step3 ^ 2 - 2 * Step2 * Step6) ^ (1 / 2)) / (Step6)
            ' s is a negative solution of the zeros of parabola.
            If found < 0 And s > 0 Then
                Step4 = s
            End If  'assign the positive solution for zeros parabola.
            ' If neither root is positive, Step4 keeps the Newton value, which already failed the
            ' test, so the call ends with -1.
            If found > 0 And s < 0 Then
                Step4 = found
            End If
            ' When both roots are positive the smaller one is taken, the first crossing along the
            ' line.
            If found > 0 And s > 0 And found > s Then
                Step4 = s
            End If
            If found > 0 And s > 0 And found < s Then
                Step4 = found
            End If
                norm_squared_gamma_vector = 0
            For pop = 0 To NStocks - 1
                epsilon_vector(pop) = System.Math.Sqrt(P(pop))
                point_to_evaluate(pop) = epsilon_vector(pop) + Step4 * delta(pop)
                'find new point (parabola) now.
                norm_squared_gamma_vector = norm_squared_gamma_vector + (point_to_evaluate(pop)) ^ 2
            Next pop
            For pop = 0 To NStocks - 1
                vector_to_evaluate(pop) = (point_to_evaluate(pop)) ^ 2 / norm_squared_gamma_vector
            Next pop
            'Next line evaluate b_not_function for vector_to_evaluate, called Step7
            Step5 = MixturesAnalysis_Support(NInds, NStocks, vector_to_evaluate, ProbGenotypes)
            If (Step5 > Step1) Then
                'if the parabola index (Step5) is better than Step1 index (a point on P line)
                MixturesAnalysis_CG_lambda_opt = Step4
                'satisfies the step 6 condition)
                Exit Function
            End If
        End If
        'If we get to here, then there was a problem with the subroutine computation
        'end of function, cannot find optimal stepsize to provide a position vector which
        'gives a higher point on function g(point_to_evaluate, Prob_to_evaluate)
        'return an index of -1, it did not find step size to provide a position vector
        'which gives a higher function value on b_not_function
        MixturesAnalysis_CG_lambda_opt = -1
        Exit Function
Abort:
        ' The message box blocks until dismissed. -1 is then returned, so the caller takes its
        ' failure path.
        MsgBox("Error in Procedure 'MixturesAnalysis_CG_lambda_opt'. The program will continue.")
        MixturesAnalysis_CG_lambda_opt = -1
    End Function

    ''' <summary>
    ''' Derivative of the log-likelihood with respect to sqrt(P(j)) when the proportions are kept
    ''' normalised, -2 * sqrt(P(j)) * (N - S(j)), where S(j) is the sum over individuals of A(i, j)
    ''' / expectation. With N = 100, S = 120 and P = 0.25 the component is 20, which pushes that
    ''' proportion up. A population whose proportion is zero gets a zero component.
    ''' </summary>
    Private Function MixturesAnalysis_CG_s_tilde(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef P() As Double, ByRef ProbGenotypes(,) As Double) As Double()
        'MixturesAnalysis_CG_s_tilde is the search direction vector. It has the same index on all parabolas (functions of lambda). 
        'MixturesAnalysis_CG_s_tilde = [ derivative of B_not_function wrt (P) ] / [ derivative of B_not_function wrt (P) (Norm 2) ]
        'where B_not_function is B_not_function = Summation (Log(Summation over j of P(j) * A(i,j)))
        Dim expectation As Double
        Dim individual As Integer
        Dim totalindinner As Integer
        Dim s_tildeSumation(NStocks - 1) As Double
        Dim Population As Integer
        For Population = 0 To NStocks - 1  'n2 loops over all populations
            For individual = 0 To NInds - 1
                'n1 loops over the individuals indexing the sample
                expectation = 0
                For totalindinner = 0 To NStocks - 1  'calculates the expected genotype of individual n1 from
                    'population n2
                    'tempnorm is an intermediate step in the calculation of the expectation
                    expectation = expectation + P(totalindinner) * ProbGenotypes(individual, totalindinner)
                Next totalindinner
                If expectation > 0 Then
                    'Next two lines calculate the derivative of LN(B_not_function) with respect to P(population)
                    s_tildeSumation(Population) = s_tildeSumation(Population) + ProbGenotypes(individual, Population) / expectation
                Else ' this is added in case a#(individual,population) has been set to zero just above.
                    ' when tempnorm is 0 then the derivative of LN(B_not_function) is 0, so this
                    ' individual adds nothing to the sum, as in Support.
                End If
            Next individual
        Next Population
        For Population = 0 To NStocks - 1
            s_tildeSumation(Population) = -2 * (System.Math.Sqrt(P(Population))) * (NInds - (s_tildeSumation(Population)))
        Next Population
        MixturesAnalysis_CG_s_tilde = s_tildeSumation
    End Function
    ''' <summary>
    ''' First derivative of the support along the line at lambda = 0, 2 * (sum of w/v - N * t).
    ''' Individuals with v = 0 are skipped, matching Support. On an error the message box is shown
    ''' and 0 is returned.
    ''' </summary>
    Private Function MixturesAnalysis_CG_b1_function(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef w() As Double, ByRef v() As Double, ByRef t As Double, ByRef P() As Double, ByRef delta() As Double, ByRef ProbGenotype(,) As Double) As Double
        'following usage of variables in MAJIC 97% discriminative power paper
        'page 471 in Ryman and Jorde 2002.
        Dim returnvalueA, returnvalueB As Double
        Dim individual As Integer
        On Error GoTo Abort
        returnvalueA = 0
        returnvalueB = 0

        For individual = 0 To NInds - 1
            If v(individual) > 0 Then
                returnvalueA = returnvalueA + (w(individual)) / (v(individual))
            End If
        Next individual
        returnvalueB = NInds * (t)
        MixturesAnalysis_CG_b1_function = 2 * (returnvalueA - returnvalueB)
        Exit Function
Abort:
        MsgBox("Error in procedure 'MixturesAnalysis_CG_b1_function.")
        Exit Function

    End Function
    ''' <summary>
    ''' For each individual, w is the sum over populations of sqrt(P) * delta * A and v is that
    ''' individual's mixture likelihood. t is the dot product of sqrt(P) and delta. All three are
    ''' accumulated, not assigned.
    ''' </summary>
    Private Sub MixturesAnalysis_CG_Calculate_wvt(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef w() As Double, ByRef v() As Double, ByRef t As Double, ByRef delta() As Double, ByRef P() As Double, ByRef ProbGenotypes(,) As Double)
        'following usage of variables in MAJIC 97% discriminative power paper
        'page 471 in Ryman and Jorde 2002.
        On Error GoTo Abort
        Dim individual, pop As Integer
        'w(individual)= Summation over Populations (of square root of p_Pop * delta_Pop * ProbGenotype )
        For individual = 0 To NInds - 1
            For pop = 0 To NStocks - 1
                w(individual) = w(individual) + (System.Math.Sqrt(P(pop))) * delta(pop) * ProbGenotypes(individual, pop)
                '2 and 3 calculate derivatives to define delta_ (descent direction vector )
                v(individual) = v(individual) + (P(pop)) * ProbGenotypes(individual, pop)
            Next pop
        Next individual
        For pop = 0 To NStocks - 1
            t = t + (System.Math.Sqrt(P(pop))) * delta(pop)
        Next pop
        Exit Sub
Abort:
        MsgBox("Error in procedure 'MixturesAnalysis_CG_Calculate_wvt.")
    End Sub

    ''' <summary>
    ''' Second derivative of the support along the line at lambda = 0, from the same w, v and t.
    ''' </summary>
    Private Function MixturesAnalysis_CG_b2_function(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef w() As Double, ByRef v() As Double, ByRef t As Double, ByRef P() As Double, ByRef delta() As Double, ByRef ProbGenotypes(,) As Double) As Double
        'Step3_4 is found for the initial optimum point (with a preliminary stepsize). 
        'See section 3.7 in Numerical Analysis, Conjugate Direction Methods, by David Kahaner.
        Dim Step1A, norm1, errorfinal, returnvalue As Double
        Dim individual, pop As Integer
        For individual = 0 To NInds - 1
            norm1 = 0
            For pop = 0 To NStocks - 1
                norm1 = norm1 + (delta(pop)) ^ 2 * ProbGenotypes(individual, pop)
            Next pop
            If v(individual) > 0 Then
                Step1A = Step1A + (norm1 / v(individual)) - 2 * (w(individual) / v(individual)) ^ 2
            End If
        Next individual
        norm1 = 0
        For pop = 0 To NStocks - 1
            norm1 = norm1 + (delta(pop)) ^ 2
        Next pop
        errorfinal = NInds * (norm1 - 2 * t ^ 2)
        returnvalue = 2 * (Step1A - errorfinal)

        MixturesAnalysis_CG_b2_function = returnvalue
        Exit Function
    End Function
    ''' <summary>
    ''' Third derivative along the line, used as the quadratic coefficient when the Newton step
    ''' fails.
    ''' </summary>
    Private Function MixturesAnalysis_CG_b3_function(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef w() As Double, ByRef v() As Double, ByRef t As Double, ByRef P() As Double, ByRef delta() As Double, ByRef ProbGenotypes(,) As Double) As Double
        'Step6 is the third derivative on a line g(optimum_pt, p_vector - (optimum_pt)).
        'It is derived in the notes Feb 1, 2000 MB146
        Dim c As Double
        Dim STEP6A, norm1, errorfinal As Double
        Dim individual, pop As Integer
        On Error GoTo Abort
        For pop = 0 To NStocks - 1
            norm1 = norm1 + (delta(pop)) ^ 2
        Next pop
        errorfinal = 0
        For individual = 0 To NInds - 1
            c = 0
            For pop = 0 To NStocks - 1
                c = c + (delta(pop)) ^ 2 * ProbGenotypes(individual, pop)
            Next pop
            If v(individual) > 0 Then
                STEP6A = STEP6A + (-3 * w(individual) * (c / (v(individual) ^ 2))) + (4 * (w(individual) / v(individual)) ^ 3)
            End If
        Next individual
        errorfinal = NInds * (3 * t * norm1 - 4 * t ^ 3)
        ' Next line corresponds to Step6 from page 6 of the notes that derive this function
        MixturesAnalysis_CG_b3_function = 4 * (STEP6A + errorfinal)
        Exit Function
Abort:
        MsgBox("Error in procedure 'MixturesAnalysis_CG_b3_function.")
    End Function

    Private Function MixturesAnalysis_CG_b4_function(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef w() As Double, ByRef v() As Double, ByVal t As Double, ByRef P() As Double, ByRef delta() As Double, ByRef ProbGenotype(,) As Double) As Double
        'Step7 is the fourth derivative on a line g(optimum_pt, p_vector - (optimum_pt)).
        'It is derived in the notes Feb 1, 2000 MB146
        On Error GoTo Abort
        Dim Step7A, norm1, term1A, term2A, errorfinal As Double
        Dim individual, pop As Integer
        For pop = 0 To NStocks - 1
            norm1 = norm1 + delta(pop) ^ 2
        Next pop
        Dim c As Double
        errorfinal = 0
        term1A = 0
        term2A = 0
        For individual = 0 To NInds - 1
            c = 0
            For pop = 0 To NStocks - 1
                c = c + (delta(pop)) ^ 2 * ProbGenotype(individual, pop)
            Next pop
            term1A = 8 * (w(individual) ^ 2) * (c / (v(individual) ^ 3))
            term1A = term1A - (c / v(individual)) ^ 2
            term1A = term1A - 8 * (w(individual) / v(individual)) ^ 4
            Step7A = Step7A + term1A
        Next individual
        term2A = 8 * (t ^ 2) * norm1
        term2A = term2A - (norm1) ^ 2
        term2A = term2A - 8 * t ^ 4
        term2A = term2A * NInds
        errorfinal = term2A
        'Next line corresponds to Step7 in the notes that derive these functions.
        MixturesAnalysis_CG_b4_function = 12 * (Step7A - errorfinal)
        Exit Function
Abort:
        MsgBox("Error in procedure 'MixturesAnalysis_CG_b4_function.")
    End Function

    ''' <summary>
    ''' Cubic Taylor model in lambda built from b1 to b4. FL is its value and FD its derivative, b2
    ''' + b3*lambda + b4*lambda^2/2.
    ''' </summary>
    Private Sub MixturesAnalysis_CG_FUNCD(ByVal b1 As Double, ByVal b2 As Double, ByVal b3 As Double, ByVal b4 As Double, ByVal lambda As Double, ByRef FL As Double, ByRef FD As Double)
        FL = b1 + b2 * lambda + b3 * (lambda ^ 2) / 2 + b4 * (lambda ^ 3) / 6
        FD = b4 * (lambda ^ 2) / 2 + b3 * (lambda) + b2
    End Sub

    ''' <summary>
    ''' Log-likelihood of the mixture for proportions P. The function name is the accumulator and
    ''' starts at 0. Individuals with zero expectation are skipped so the sum stays finite.
    ''' </summary>
    Private Function MixturesAnalysis_Support(ByVal NInds As Integer, ByVal NStocks As Integer, ByRef P() As Double, ByRef ProbGenotypes(,) As Double) As Double
        'MixturesAnalysis_Support is B_not_function( based on ps_exponent notes
        On Error GoTo Abort
        Dim individual As Integer
        Dim expectation As Double
        Dim pop As Integer
        For individual = 0 To NInds - 1
            'population loops over all populations.
            'tempnorm is an intermediate step in the calculation of the expectation
            expectation = 0
            For pop = 0 To NStocks - 1
                expectation = expectation + P(pop) * ProbGenotypes(individual, pop)
                'calculates the expected genotype of individual n1 from
            Next pop
            'now sums the logarithm of the expectation for each individual
            If expectation > 0 Then
                MixturesAnalysis_Support = MixturesAnalysis_Support + Math.Log(expectation)
            End If
        Next individual
        Exit Function
Abort:
        MsgBox("Error in procedure 'MixturesAnalysis_Support.")
    End Function

End Module
