' Performs monetary-unit sampling over a column of book values and evaluates the audited sample.
' The constructor fills lookup tables of risk percentages, expansion factors and reliability
' factors for zero to twenty misstatements; the planning and evaluation methods read them through
' RiskIndex. Sample adds book values into a running total and records a clsMUSHit in HitPoints
' each time that total reaches the next interval limit. EvaluateSample collects overstated rows on
' a temporary sheet, sorts them, and writes a staged evaluation with totals to a chosen sheet.
' Most methods run under On Error Resume Next, so a failing statement is skipped instead of
' raised.
Imports Microsoft.Office.Interop.Excel

Friend Class clsMUS
    ''' <summary>
    ''' Sampling interval in currency units; set by Sample, SetEvaluationParameters and
    ''' CalculateSamplingInterval, and read by EvaluateSample for projection and basic precision.
    ''' </summary>
    Public mSamplingInterval As Double
    ''' <summary>
    ''' Seed passed to Randomize in Sample; the same seed with the same data and interval repeats
    ''' the same start value and hits.
    ''' </summary>
    Public mSeed As Double
    Private n As Integer 'number of rows in book value array
    ''' <summary>
    ''' Random start between 1 and the interval, drawn once per Sample call; it is the first
    ''' running-total limit.
    ''' </summary>
    Private StartValue As Double
    Public SampleSize As Integer
    ''' <summary>
    ''' Created in the constructor; Sample appends one clsMUSHit per hit, so a row spanning several
    ''' intervals contributes several entries.
    ''' </summary>
    Public HitPoints As Collection
    Private Population As Double
    Private Materiality As Double
    Private ExpectedMisstatement As Double
    Private mRisk As Double
    Private mBasicPrecision As Double
    Private mExpansionFactor As Double
    Private mReliabilityFactor As Double
    Public TotalProjectedMisstatement As Double
    Public TotalIncrementalAllowanceForProjectedMisstatement As Double
    Public AllowanceForSamplingRisk As Double
    Public UpperLimitOnMisstatement As Double
    ''' <summary>
    ''' Risk percentages at indexes 1 to 5 (1, 5, 10, 15, 20); index 0 is never written by SetArray
    ''' and stays 0.
    ''' </summary>
    Private Risks(5) As Double
    ''' <summary>
    ''' Expansion factors matched by column to Risks, so risk 5 at index 2 gives 1.6.
    ''' </summary>
    Private ExpansionFactors(5) As Double
    ''' <summary>
    ''' Row is the number of misstatements (0 to 20) and column is the risk index from 1 to 5;
    ''' column 0 stays 0. For example, row 0 column 2 gives 3 for 5% risk, and row 1 column 2 gives
    ''' 4.75.
    ''' </summary>
    Private ReliabilityFactors(20, 5) As Double

    Sub New()
        On Error Resume Next
        Me.HitPoints = New Collection
        InitializeTables()
    End Sub

    Private Sub InitializeTables()
        On Error Resume Next
        ' Row -1 tells SetArray to fill a one-dimensional table; element 0 of each source array is
        ' skipped because copying starts at 1.
        Me.SetArray(-1, 5, Me.Risks, New Integer() {0, 1, 5, 10, 15, 20})
        Me.SetArray(-1, 5, Me.ExpansionFactors, New Double() {0, 1.9, 1.6, 1.5, 1.4, 1.3})
        ' Each call fills one row of the reliability table, and the row number equals the count of
        ' misstatements it serves.
        Me.SetArray(0, 5, Me.ReliabilityFactors, New Double() {0, 4.61, 3, 2.31, 1.9, 1.61})
        Me.SetArray(1, 5, Me.ReliabilityFactors, New Double() {0, 6.64, 4.75, 3.89, 3.38, 3})
        Me.SetArray(2, 5, Me.ReliabilityFactors, New Double() {0, 8.41, 6.3, 5.33, 4.72, 4.28})
        Me.SetArray(3, 5, Me.ReliabilityFactors, New Double() {0, 10.05, 7.76, 6.69, 6.02, 5.52})
        Me.SetArray(4, 5, Me.ReliabilityFactors, New Double() {0, 11.61, 9.16, 8, 7.27, 6.73})
        Me.SetArray(5, 5, Me.ReliabilityFactors, New Double() {0, 13.11, 10.52, 9.28, 8.5, 7.91})
        Me.SetArray(6, 5, Me.ReliabilityFactors, New Double() {0, 14.57, 11.85, 10.54, 9.7, 9.08})
        Me.SetArray(7, 5, Me.ReliabilityFactors, New Double() {0, 16, 13.15, 11.78, 10.9, 10.24})
        Me.SetArray(8, 5, Me.ReliabilityFactors, New Double() {0, 17.41, 14.44, 13, 12.08, 11.38})
        Me.SetArray(9, 5, Me.ReliabilityFactors, New Double() {0, 18.79, 15.71, 14.21, 13.25, 12.52})
        Me.SetArray(10, 5, Me.ReliabilityFactors, New Double() {0, 20.15, 16.97, 15.41, 14.42, 13.66})
        Me.SetArray(11, 5, Me.ReliabilityFactors, New Double() {0, 21.49, 18.21, 16.6, 15.57, 14.78})
        Me.SetArray(12, 5, Me.ReliabilityFactors, New Double() {0, 22.83, 19.45, 17.79, 16.72, 15.9})
        Me.SetArray(13, 5, Me.ReliabilityFactors, New Double() {0, 24.14, 20.67, 18.96, 17.86, 17.02})
        Me.SetArray(14, 5, Me.ReliabilityFactors, New Double() {0, 25.45, 21.89, 20.13, 19, 18.13})
        Me.SetArray(15, 5, Me.ReliabilityFactors, New Double() {0, 26.75, 23.1, 21.3, 20.13, 19.24})
        Me.SetArray(16, 5, Me.ReliabilityFactors, New Double() {0, 28.03, 24.31, 22.46, 21.26, 20.34})
        Me.SetArray(17, 5, Me.ReliabilityFactors, New Double() {0, 29.31, 25.5, 23.61, 22.39, 21.44})
        Me.SetArray(18, 5, Me.ReliabilityFactors, New Double() {0, 30.59, 26.7, 24.76, 23.51, 22.54})
        Me.SetArray(19, 5, Me.ReliabilityFactors, New Double() {0, 31.85, 27.88, 25.91, 24.63, 23.64})
        Me.SetArray(20, 5, Me.ReliabilityFactors, New Double() {0, 33.11, 29.07, 27.05, 25.74, 24.73})
    End Sub

    ''' <summary>
    ''' Dest receives the field's array object, so writes through the late-bound Object land in that
    ''' field even though it is passed ByVal. Source element 0 is never read.
    ''' </summary>
    Private Sub SetArray(ByVal Row As Integer, ByVal nCols As Integer, ByVal Dest As Object, ByVal Source As Object)
        On Error Resume Next
        Dim j As Integer
        If Row = -1 Then
            For j = 1 To nCols
                Dest(j) = Source(j)
            Next
            Exit Sub
        End If
        For j = 1 To nCols
            Dest(Row, j) = Source(j)

        Next
    End Sub

    ''' <summary>
    ''' Maps a risk percentage to a table column by matching its rounded integer value. For example,
    ''' 10 returns 3. A value not in the table, such as 2, falls back to index 1, the 1% column.
    ''' </summary>
    Public Function RiskIndex(ByVal Risk As Double) As Integer
        On Error Resume Next
        Dim i As Integer
        RiskIndex = 1
        For i = 1 To 5
            If Me.Risks(i) = CInt(Risk) Then
                RiskIndex = i
                Exit Function
            End If
        Next
    End Function

    Public Function BasicPrecision() As Double
        Return Me.mBasicPrecision
    End Function

    Public Function ExpansionFactor(ByVal Risk As Double) As Double
        On Error Resume Next
        Return Me.ExpansionFactors(Me.RiskIndex(Risk))
    End Function

    ''' <summary>
    ''' nMisstatements selects the row, so it must be between 0 and 20 for a value from the table.
    ''' </summary>
    Public Function ReliabilityFactor(ByVal nMisstatements As Integer, ByVal Risk As Double) As Double
        On Error Resume Next
        Return Me.ReliabilityFactors(nMisstatements, Me.RiskIndex(Risk))
    End Function

    ''' <summary>
    ''' Prepares evaluation from a known interval. Basic precision is the interval times the
    ''' zero-misstatement factor: a 1000 interval at 5% risk gives 1000 × 3 = 3000.
    ''' </summary>
    Public Sub SetEvaluationParameters(ByVal Risk As Double, ByVal si As Double)
        On Error Resume Next
        Me.mRisk = Risk
        Me.mSamplingInterval = si
        ' The expansion factor is stored here but is not used by the evaluation arithmetic in
        ' EvaluateSample.
        Me.mExpansionFactor = Me.ExpansionFactor(Me.mRisk)
        Me.mReliabilityFactor = Me.ReliabilityFactor(0, Me.mRisk)
        Me.mBasicPrecision = Me.mSamplingInterval * Me.mReliabilityFactor
    End Sub

    ''' <summary>
    ''' Plans the interval as (materiality − expected × expansion factor) / zero-misstatement
    ''' factor. For example, materiality 50000, expected 10000 and 5% risk give (50000 − 16000) / 3
    ''' = 11333.33.
    ''' </summary>
    Public Function CalculateSamplingInterval(ByVal Risk As Double, ByVal Materiality As Double, ByVal Expected As Double) As Double
        On Error Resume Next
        Me.mRisk = Risk
        Me.mExpansionFactor = Me.ExpansionFactor(Me.mRisk)
        Me.mReliabilityFactor = Me.ReliabilityFactor(0, Me.mRisk)
        Me.mSamplingInterval = Math.Round((Materiality - (Expected * Me.mExpansionFactor)) / Me.mReliabilityFactor, 0)
        Me.mSamplingInterval = (Materiality - (Expected * Me.mExpansionFactor)) / Me.mReliabilityFactor
        ' Also sets basic precision, so a later EvaluateSample reports figures consistent with
        ' this interval.
        Me.mBasicPrecision = Me.mSamplingInterval * Me.mReliabilityFactor

        Return Me.mSamplingInterval
    End Function

    ''' <summary>
    ''' Returns the sample size: the reliability factor divided by the tolerable rate less the
    ''' expected rate times the expansion factor.
    ''' </summary>
    Public Function CalculateSampleSize(ByVal Risk As Double, ByVal TDR As Double, ByVal EER As Double) As Double
        On Error Resume Next
        Me.mRisk = Risk
        Me.mExpansionFactor = Me.ExpansionFactor(Me.mRisk)
        Me.mReliabilityFactor = Me.ReliabilityFactor(0, Me.mRisk)
        ' For example, 5% risk, TDR 0.05 and EER 0.01 give 3 / (0.05 − 0.016) = 88.24, unrounded.
        ' If EER × factor equals TDR, Double division yields infinity instead of an error.
        Return Me.mReliabilityFactor / (TDR - (EER * Me.mExpansionFactor))
    End Function

    ''' <summary>
    ''' Data is a two-dimensional array whose column 1 holds book values in rows 1 to UBound. The
    ''' result is True only when every row was walked without passing 10,000 hits. bFixed chooses
    ''' fixed steps of si or a fresh random step within each interval.
    ''' </summary>
    Public Function Sample(ByVal Data As Object, ByVal si As Double, ByVal Sd As Double, Optional ByVal bFixed As Boolean = True) As Boolean
        On Error Resume Next
        Dim X As Double
        Dim bValueSet As Boolean
        Dim hp As clsMUSHit
        Dim i As Integer
        Dim RunSum As Double
        Dim IntervalLimit As Double
        Dim IntervalIndex As Integer
        Sample = False
        Me.n = UBound(Data, 1)
        Me.mSamplingInterval = si
        Me.mSeed = Sd
        ' Rnd with a negative argument followed by Randomize is the VB idiom that makes Randomize
        ' reseed, so the sequence depends only on mSeed.
        X = Rnd(-1) ' Reset random-number generator so seed can affect:
        Call Randomize(Me.mSeed)
        'roll the sampling interval die once
        Me.StartValue = Fix((Me.mSamplingInterval - 1 + 1) * Rnd() + 1)


        IntervalLimit = (Me.StartValue)
        RunSum = 0
        IntervalIndex = 1
        ' Counts hits in this call only; HitPoints is not emptied here.
        Me.SampleSize = 0

        ' bValueSet means the current row still reaches the next limit, so the loop tests that row
        ' again without adding its value twice.
        bValueSet = False

        i = 1
        Do While i <= Me.n
            If bValueSet Then
            Else
                RunSum += Data(i, 1)
            End If
            bValueSet = False
            ' Worked case: si 100, start 30, values 50 then 250. Row 1 gives total 50 ≥ 30, a hit,
            ' then the next limit is 130. Row 2 gives total 300, a hit, limit 230, still ≤ 300, so
            ' the same row hits again, limit 330, then the walk moves on.
            If RunSum >= IntervalLimit Then
                hp = New clsMUSHit()
                ' Passes the row, the limit crossed, the running total, the row's value and the
                ' dollar range of the current interval, from IntervalIndex to IntervalIndex + si −
                ' 1.
                hp.Hit(i, IntervalLimit, RunSum, Data(i, 1), IntervalIndex, IntervalIndex + Me.mSamplingInterval - 1)
                Me.HitPoints.Add(hp)
                ' Advanced before the next limit is chosen, so a random limit in the non-fixed
                ' branch falls inside the following interval.
                IntervalIndex += Me.mSamplingInterval
                If bFixed Then
                    'If fixed, row numbers will occur regular intervals of si
                    IntervalLimit = IntervalLimit + Me.mSamplingInterval
                Else
                    'else each number will be in a random ra between 1 and si
                    'relative to the last value hit by si!
                    'so if 10 is the last value hit and si=5
                    'this limit is set to to some number between 11 and 15 inclusive
                    'not just 15
                    IntervalLimit = IntervalIndex + Fix((Me.mSamplingInterval - 1 + 1) * Rnd() + 1)
                End If
                Me.SampleSize += 1
                If Me.SampleSize > 10000 Then
                    jwMsgBox(aaMsg(2953, "The sample size has exceeded 10,000", False), True)
                    Exit Function
                End If
                ' Rows with zero value are never hit, because the walk leaves a row only when the
                ' next limit exceeds the running total.
                If IntervalLimit > RunSum Then
                    'if Not next Limit in current row
                    'then advance to next row
                    i += 1
                Else
                    bValueSet = True
                End If
            Else
                'else get next row
                i += 1
            End If
        Loop
        Sample = True
    End Function

    ''' <summary>
    ''' Reads book and audited columns by name from wksSchema and treats row 1 of each as a header.
    ''' Results go to the sheet chosen through SelectSheet. The public totals are set as side
    ''' effects. Returns False on more than 20 misstatements, a failed schema Init or an empty sheet
    ''' selection.
    ''' </summary>
    Public Function EvaluateSample(ByVal wksSchema As clsWorksheetSchema, ByVal bvColumnName As String, ByVal avColumnName As String, ByVal si As Double, ByVal Risk As Double) As Boolean
        On Error Resume Next

        Dim av, bv As Object
        Dim i As Integer
        Dim xlWS As Worksheet
        Dim TotalRowCount As Integer
        Dim FinalRowCount As Integer
        Dim progressBar As Integer
        Dim Taint As Double
        Dim wksSchemaMisstatements As clsWorksheetSchema
        Dim MisstatementCount As Integer
        Dim LastReliabilityFactor As Double
        Dim CurrentReliabilityFactor As Double
        Dim ReliabilityIncrement As Double
        Dim StageIncrement As Double
        Dim m As Boolean
        Dim bMisstatement As Boolean
        Dim s As String
        Dim s1 As String
        Dim wksX As Worksheet
        Dim sortCol As clsSortColumns
        Dim RowsCopied As Integer
        Dim ws As clsExcelWriter

        EvaluateSample = False

        ' Sets the interval, risk and basic precision that the staging arithmetic below depends
        ' on.
        Call Me.SetEvaluationParameters(Risk, si)

        bv = wksSchema.ColumnValues(wksSchema.ColumnNumber(bvColumnName, True), 0, 0)
        av = wksSchema.ColumnValues(wksSchema.ColumnNumber(avColumnName, True), 0, 0)
        Me.n = UBound(av, 1)

        MisstatementCount = 0

        ' The temporary sheet holds one row per misstatement under five headers so the list can be
        ' sorted before staging; it is deleted after the output is written.
        wksX = xlCreateTempSheet()

        wksX.Range(xlMakeCellRange(1, 1)).Value = bvColumnName
        wksX.Range(xlMakeCellRange(1, 2)).Value = avColumnName
        wksX.Range(xlMakeCellRange(1, 3)).Value = aaMsg(1910, "Difference", False)
        wksX.Range(xlMakeCellRange(1, 4)).Value = aaMsg(2800, "Taint", False)
        wksX.Range(xlMakeCellRange(1, 5)).Value = aaMsg(2801, "ProjectedMisstatement", False)

        'find Number of misstatements
        For i = 2 To Me.n
            ' A value that can't be compared, such as text, leaves the flag False: no misstatement.
            bMisstatement = False
            ' Only overstatements count: book value above audited value. Understated or equal rows
            ' are ignored.
            bMisstatement = bv(i, 1) > av(i, 1)
            If bMisstatement Then
                MisstatementCount += 1

                ' The cap matches the last row of the reliability table, 20, which the stage
                ' counter below indexes.
                If MisstatementCount > 20 Then
                    jwMsgBox(aaMsg(2954, "The maximum number of misstatement errors must be 20 or less.", False), True)
                    Exit Function
                End If

                wksX.Range(xlMakeCellRange(MisstatementCount + 1, 1)).Value = bv(i, 1)
                wksX.Range(xlMakeCellRange(MisstatementCount + 1, 2)).Value = av(i, 1)
                wksX.Range(xlMakeCellRange(MisstatementCount + 1, 3)).Value = bv(i, 1) - av(i, 1)

                ' Taint is the difference as a fraction of book value; 400 booked and 300 audited
                ' give 0.25.
                Taint = (bv(i, 1) - av(i, 1)) / bv(i, 1)
                wksX.Range(xlMakeCellRange(MisstatementCount + 1, 4)).Value = Taint

                ' An item larger than the interval projects its full difference. A smaller one
                ' projects taint × interval, so 0.25 with interval 1000 projects 250.
                If bv(i, 1) > Me.mSamplingInterval Then
                    wksX.Range(xlMakeCellRange(MisstatementCount + 1, 5)).Value = bv(i, 1) - av(i, 1)
                Else
                    wksX.Range(xlMakeCellRange(MisstatementCount + 1, 5)).Value = Math.Round(Taint * Me.mSamplingInterval, 2)
                End If
            End If
        Next

        'reorder list with values at the top descending
        '5 is column # which contains Projected Misstatements
        sortCol = New clsSortColumns
        ' Column 5 holds the projected misstatement, so after sorting, the largest projections
        ' take the earliest and largest reliability-factor increments.
        Call sortCol.Add(5, 2, "", "")

        Dim wksXschema As New clsWorksheetSchema
        If wksXschema.Init("", "", False, True, True) = False Then
            Exit Function
        End If

        Call wksXschema.Sort(sortCol, False, Nothing, False)

        ' Re-read after sorting so row i + 1 in the loop below follows the sorted order; row 1
        ' holds the headers.
        bv = wksXschema.ColumnValues(1, 0, 0)
        av = wksXschema.ColumnValues(2, 0, 0)


        m = False

        ' An empty sheet name ends the evaluation with False before anything is written.
        s1 = wksSchema.SelectSheet(aaMsg(2802, "Evaluation Of", False), m, "", False)
        If s1 = "" Then
            Exit Function
        End If


        ' Output goes to whatever sheet is active after the selection.
        xlWS = AddinModule.ExcelApp.ActiveSheet

        progressBar = 0
        UpdateStatus(aaMsg(1876, "Analyzing ", False) & wksSchema.sSheetName, "", progressBar)

        ws = New clsExcelWriter
        ' The header row below lays out columns 2 to 11; each misstatement later fills one row
        ' under it.
        Call ws.wksInit(1, xlWS, 32)

        Call ws.wksWriteCell(1, aaMsg(2803, "PPS/MUS Sample Evaluation", False), False)
        Call ws.wksWriteCell(2, aaMsg(2804, "Misstatement#", False), False)
        Call ws.wksWriteCell(3, aaMsg(2805, "BookValue", False), False)
        Call ws.wksWriteCell(4, aaMsg(2806, "AuditedValue", False), False)
        Call ws.wksWriteCell(5, aaMsg(1910, "Difference", False), False)
        Call ws.wksWriteCell(6, aaMsg(2800, "Taint", False), False)
        Call ws.wksWriteCell(7, aaMsg(2801, "ProjectedMisstatement", False), False)
        Call ws.wksWriteCell(8, aaMsg(2807, "SamplingInterval", False), False)
        Call ws.wksWriteCell(9, aaMsg(2808, "ReliabiltyFactor", False), False)
        Call ws.wksWriteCell(10, aaMsg(2809, "ReliabiltyFactorIncrement", False), False)
        Call ws.wksWriteCell(11, aaMsg(2810, "IncrementalAllowance", False), False)
        Call ws.wksNextRow()

        'Evaluate Sample
        Dim stage As Integer
        stage = 0
        ' Stage 0 records the zero-misstatement factor as the starting point for the first
        ' increment.
        LastReliabilityFactor = Me.ReliabilityFactor(stage, Me.mRisk)
        Call ws.wksWriteCell(2, stage, False)
        Call ws.wksWriteCell(8, Math.Round(LastReliabilityFactor, 2), False)
        Call ws.wksNextRow()
        stage = 1

        Me.TotalProjectedMisstatement = 0
        Me.TotalIncrementalAllowanceForProjectedMisstatement = 0

        ' Loops over the sorted misstatements. The progress value runs from 1 to 100 percent of
        ' MisstatementCount. This loop is not entered when there are no misstatements, so the
        ' totals stay 0.
        For i = 1 To MisstatementCount
            progressBar = Int(i / MisstatementCount * 100)
            UpdateStatus("", aaMsg(2811, "Stage ", False) & CStr(i), progressBar)

            ws.wksWriteCell(2, stage, False)
            ws.wksWriteCell(3, bv(i + 1, 1), False)
            ws.wksWriteCell(4, av(i + 1, 1), False)
            ws.wksWriteCell(5, bv(i + 1, 1) - av(i + 1, 1), False)


            Dim Precision As Double
            ' Precision here is the item's taint, computed the same way as on the temporary sheet.
            Precision = (bv(i + 1, 1) - av(i + 1, 1)) / bv(i + 1, 1)
            ws.wksWriteCell(6, Math.Round(Precision, 2), False)
            ws.wksWriteCell(8, Math.Round(Me.mSamplingInterval, 2), False)

            CurrentReliabilityFactor = Me.ReliabilityFactor(stage, Me.mRisk)


            ' Items above the interval add their full difference to projected misstatement, but
            ' they neither use a stage nor add an incremental allowance.
            If bv(i + 1, 1) > Me.mSamplingInterval Then
                ws.wksWriteCell(7, bv(i + 1, 1) - av(i + 1, 1), False)

                Me.TotalProjectedMisstatement = Me.TotalProjectedMisstatement + bv(i + 1, 1) - av(i + 1, 1)
            Else
                ws.wksWriteCell(7, Math.Round(Precision * Me.mSamplingInterval, 2), False)

                ws.wksWriteCell(9, Math.Round(CurrentReliabilityFactor, 2), False)

                ' Factor increment minus one. At 5% risk the first stage gives round(4.75 − 3, 2)
                ' − 1 = 0.75.
                ReliabilityIncrement = Math.Round(CurrentReliabilityFactor - LastReliabilityFactor, 2) - 1
                ws.wksWriteCell(10, ReliabilityIncrement, False)

                ' Incremental allowance is taint × interval × increment. With taint 0.25, interval
                ' 1000 and increment 0.75 it is 187.5.
                StageIncrement = Math.Round(Precision * Me.mSamplingInterval * ReliabilityIncrement, 2)
                ws.wksWriteCell(11, StageIncrement, False)

                Me.TotalIncrementalAllowanceForProjectedMisstatement += StageIncrement

                ' The stage advances only for items at or below the interval, so the next such
                ' item uses the next row of the table.
                stage += 1
                LastReliabilityFactor = CurrentReliabilityFactor

                Me.TotalProjectedMisstatement = Me.TotalProjectedMisstatement + Math.Round(Precision * Me.mSamplingInterval, 2)

            End If

            ws.wksNextRow()

        Next

        ' Basic precision plus incremental allowances. Continuing the example: 3000 + 187.5 =
        ' 3187.5.
        Me.AllowanceForSamplingRisk = Math.Round(Me.mBasicPrecision + Me.TotalIncrementalAllowanceForProjectedMisstatement, 2)

        ' Adds projected misstatement, so the example gives 3187.5 + 250 = 3437.5.
        Me.UpperLimitOnMisstatement = Math.Round(Me.AllowanceForSamplingRisk + Me.TotalProjectedMisstatement, 2)


        ' Totals row: column 7 holds projected misstatement and column 11 holds the incremental
        ' allowance.
        ws.wksWriteCell(7, Math.Round(Me.TotalProjectedMisstatement, 2), False)
        ws.wksWriteCell(11, Math.Round(Me.TotalIncrementalAllowanceForProjectedMisstatement, 2), False)


        ws.wksNextRow()
        ws.wksFlush()
        Call ws.wksFinit()

        ' Builds a multi-line description of the inputs and results that is passed to FormatSheet
        ' as header text.
        s = THISAPP & aaMsg(2812, " PPS/MUS Evaluation", False) & vbLf
        s &= aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        s &= aaMsg(2813, "Book Value Column: ", False) & bvColumnName & vbLf
        s &= aaMsg(2814, "Audited Value Column: ", False) & avColumnName & vbLf
        s &= aaMsg(2815, "Sampling Interval: ", False) & CStr(si) & vbLf
        s &= aaMsg(2816, "Risk: ", False) & CStr(Risk) & "%" & vbLf
        s &= aaMsg(2817, "  BasicPrecision: ", False) & Format(Me.BasicPrecision(), xlLocaleFormat("#,##0.00")) & vbLf
        s &= aaMsg(2818, "+ Total Incremental Allowance For Projected Misstatement: ", False) & Format(Me.TotalIncrementalAllowanceForProjectedMisstatement, xlLocaleFormat("#,##0.00")) & vbLf
        s &= aaMsg(2819, "= Allowance For Sampling Risk: ", False) & Format(Me.AllowanceForSamplingRisk, xlLocaleFormat("#,##0.00")) & vbLf
        s &= aaMsg(2820, "+ Total Projected Misstatement: ", False) & Format(Me.TotalProjectedMisstatement, xlLocaleFormat("#,##0.00")) & vbLf
        s &= aaMsg(2821, "= Upper Limit On Misstatement: ", False) & Format(Me.UpperLimitOnMisstatement, xlLocaleFormat("#,##0.00")) & vbLf

        wksSchemaMisstatements = New clsWorksheetSchema
        ' The row count and the FormatSheet call depend on this Init succeeding; otherwise the
        ' text is built but not used.
        If wksSchemaMisstatements.Init("", "", False, True, True) Then
            s &= aaMsg(1796, "# Rows: ", False) & CStr(wksSchemaMisstatements.nRows) & vbLf

            'save the comments 
            s &= "//"

            wksSchemaMisstatements.FormatSheet(1, 1, True, s, True, True, True, True, False)

        End If

        xlWS.UsedRange.NumberFormat = xlLocaleFormat("#,##0.00")

        Call xlDeleteSheet(wksX)


        ' First free row under the used range; the summary block below starts there.
        TotalRowCount = xlWS.UsedRange.Rows.Count + 1
        FinalRowCount = TotalRowCount

        ' Column 2 holds stage numbers, so it gets a whole-number format.
        xlWS.Range(xlMakeRange(2, 2, TotalRowCount, 2)).NumberFormat = xlLocaleFormat("###")

        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2822, "Book Value", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = bvColumnName
        TotalRowCount = TotalRowCount + 1
        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2823, "Audited Value", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = avColumnName

        TotalRowCount = TotalRowCount + 2

        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2790, "Sampling Interval", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(si, 2)

        TotalRowCount = TotalRowCount + 1
        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2795, "Risk", False)
        ' Stored as a fraction and formatted as a percent below: a risk of 5 becomes 0.05, shown
        ' as 5.00%.
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(Risk / 100, 2)
        ' Remembers the risk row so only that cell gets the percent format.
        RowsCopied = TotalRowCount

        TotalRowCount = TotalRowCount + 2

        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2799, "Basic Precision", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(Me.BasicPrecision, 2)

        TotalRowCount = TotalRowCount + 1

        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2824, "Total Incremental Allowance", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(Me.TotalIncrementalAllowanceForProjectedMisstatement, 2)

        Call xlUnderLineRange(xlWS, xlMakeCellRange(TotalRowCount, 2))
        ' The leading apostrophe makes Excel store + as text instead of reading it as a formula.
        xlWS.Range(xlMakeCellRange(TotalRowCount, 3)).Value = "'+"


        TotalRowCount = TotalRowCount + 1
        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2825, "Allowance For Sampling Risk", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(Me.AllowanceForSamplingRisk, 2)

        TotalRowCount = TotalRowCount + 1
        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2826, "Total Projected Misstatement", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(Me.TotalProjectedMisstatement, 2)

        Call xlUnderLineRange(xlWS, xlMakeCellRange(TotalRowCount, 2))
        xlWS.Range(xlMakeCellRange(TotalRowCount, 3)).Value = "'+"

        TotalRowCount = TotalRowCount + 1
        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2827, "Upper Limit On Misstatement", False)
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = Math.Round(Me.UpperLimitOnMisstatement, 2)

        TotalRowCount = TotalRowCount + 1
        On Error Resume Next
        xlWS.Range(xlMakeRange(FinalRowCount, 2, TotalRowCount - 1, 2)).Font.Bold = True
        ' Starts two rows below the column-name rows, so only numeric summary cells get the
        ' currency format.
        xlWS.Range(xlMakeRange(FinalRowCount + 2, 2, TotalRowCount - 1, 2)).NumberFormat = xlLocaleFormat("#,###.00")
        xlWS.Range(xlMakeCellRange(RowsCopied, 2)).NumberFormat = xlLocaleFormat("0.00%")
        xlWS.Range(xlMakeRange(FinalRowCount, 1, TotalRowCount - 1, 1)).Columns.AutoFit()
        xlWS.Range(xlMakeRange(FinalRowCount, 2, TotalRowCount - 1, 2)).Columns.AutoFit()

        TotalRowCount = TotalRowCount + 1
        xlWS.Range(xlMakeCellRange(TotalRowCount, 1)).Value = aaMsg(2828, "Statistical Conclusion", False)
        ' Confidence is 100 minus risk, so 5% risk reads as 95% confidence in the upper limit.
        xlWS.Range(xlMakeCellRange(TotalRowCount, 2)).Value = aaMsg(2829, "There is a ", False) & 100 - Me.mRisk & aaMsg(2830, "% confidence that the upper error limit on misstatement does not exceed ", False) & Format(Me.UpperLimitOnMisstatement, xlLocaleFormat("#,##0.00"))

        TotalRowCount = TotalRowCount + 1

        Call StatusDone()
        EvaluateSample = True
    End Function


End Class
