' Sorts worksheet rows into bands by the value in one key column and builds a summary table of
' counts, totals and percentages per band. Init creates band objects 0 to nBands+2. Band 0 takes
' values below the first lower bound, nBands+1 takes values not below any upper bound, and
' nBands+2 accumulates every counted row. Stratify classifies the whole sheet and StratifyKey one
' run of rows sharing a sort key; both fill StratifiedCells. Sample picks rows per band using the
' keyCells that Stratify leaves filled, so Stratify must run before it.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Friend Class clsStratify
    
    ''' <summary>
    ''' BandData holds indices 0 to 66 and the code also uses bands nBands+1 and nBands+2, so nBands
    ''' must not exceed 64.
    ''' </summary>
    Const MaxStratifyBands = 66
    ''' <summary>
    ''' Only reported through MaxBands; changing it does not resize BandData.
    ''' </summary>
    Dim nMaxBands As Integer = MaxStratifyBands

    Dim BandData(MaxStratifyBands) As clsStratifyBand
    Public nBands As Integer ' Number of bands requested

    ''' <summary>
    ''' Filled by Sample as a one-column array. Row 1 holds the Strata heading and each later row
    ''' holds the band index of one selected record, in sheet order.
    ''' </summary>
    Dim SampleBands As Object
    ''' <summary>
    ''' Sum of vSampleSize over bands 0 to nBands+1, set by Sample.
    ''' </summary>
    Public tSampleSize As Object

    ''' <summary>
    ''' Indexed by sheet row. Sample sets the header row and each selected row to True; other
    ''' entries stay Nothing.
    ''' </summary>
    Public bRecordsSelected As Object
    
    Public Column As Integer
    Public ColumnName As String
    Public ColumnType As Integer

    Public TotalsColumn As Integer
    Public TotalsColumnName As String

    ''' <summary>
    ''' Values of the totals column as a (row, 1) array, or of the key column when TotalsColumn is
    ''' 0; released at the end of each run.
    ''' </summary>
    Public cells As Object
    ''' <summary>
    ''' Key column values indexed (row, 1) and read by StratifyItem. Stratify leaves this filled;
    ''' StratifyKey clears it.
    ''' </summary>
    Public keyCells As Object
    ''' <summary>
    ''' Summary table of nBands+4 rows by 6 columns: a header row, one row per band 0 to nBands+1,
    ''' then a totals row.
    ''' </summary>
    Public StratifiedCells As Object
    Public strataCol As Object

    ''' <summary>
    ''' When True, Stratify overwrites column Column+1 from row 2 down with each row's band index,
    ''' or a blank when the row could not be classified.
    ''' </summary>
    Public bAddStrata As Boolean
    Public Stats As clsStats

    Public Schema As clsWorksheetSchema
    ''' <summary>
    ''' Read only by StratifyKey, which uses this sheet rather than Schema.Sheet; Init does not set
    ''' it.
    ''' </summary>
    Public Sheet As Excel.Worksheet

    Sub Dispose()

        Stats = Nothing
        Schema = Nothing
        Sheet = Nothing

        Dim i As Integer

        For i = 1 To nBands
            BandData(i) = Nothing
        Next

    End Sub

    ''' <summary>
    ''' BandsLo and BandsHi are read at indices 1 to n. StratifyItem takes the first band whose
    ''' upper bound exceeds the value, so bounds are expected to ascend. Every band 0 to n+2 gets a
    ''' fresh band object and Stats.
    ''' </summary>
    Sub Init(ByVal n As Integer, ByVal BandsLo As Object, ByVal BandsHi As Object, ByVal colNo As Integer, ByVal colType As Integer, _
    ByVal totColNo As Integer, ByVal wksSchema As clsWorksheetSchema)

        Schema = wksSchema
        nBands = n

        ColumnName = Schema.ColumnName(colNo, False)
        ColumnType = colType
        Column = colNo

        TotalsColumn = totColNo
        TotalsColumnName = Schema.ColumnName(totColNo, False)

        Stats = New clsStats

        ' Get Bands
        Dim i As Integer
        For i = 0 To nBands + 2
            BandData(i) = New clsStratifyBand
            BandData(i).Stats = New clsStats
        Next
        For i = 1 To nBands
            BandData(i).vHigh = BandsHi(i)
            BandData(i).vLow = BandsLo(i)
        Next

    End Sub

    Public Property MaxBands() As Integer
        Get
            Return nMaxBands
        End Get
        Set(ByVal value As Integer)
            nMaxBands = value
        End Set
    End Property

    ''' <summary>
    ''' Index 0 is the below-range band, 1 to nBands the configured bands, nBands+1 the overflow
    ''' band and nBands+2 the all-rows accumulator.
    ''' </summary>
    Default Public Property Bands(ByVal i As Integer) As Object
        Get
            Return BandData(i)
        End Get
        Set(ByVal value As Object)
            BandData(i) = value
        End Set
    End Property
    Public Function Item(ByVal i As Integer) As clsStratifyBand
        Return BandData(i)
    End Function

    ''' <summary>
    ''' Returns True when every row is processed, or False if the user cancels through the status
    ''' display.
    ''' </summary>
    Function Stratify(Optional ByVal bUI As Boolean = False) As Boolean

        Stratify = False
        Dim i As Integer
        Dim totals As Double
        Dim percent As Double
        Dim r1 As Excel.Range
        Dim rStrata As Excel.Range = Nothing
        Dim r As Integer

        If bAddStrata Then
            ' The whole column is read and written back, so row 1 keeps its heading.
            rStrata = Schema.Sheet.range(modExcelRanges.xlMakeColumnRange(Column + 1, 1, Schema.endRow))
            strataCol = rStrata.Value
        End If

        r1 = Schema.Sheet.range(modExcelRanges.xlMakeColumnRange(Column, 1, Schema.endRow))
        keyCells = r1.Value
        ' TotalsColumn is tested as a number, so 0 leaves r1 on the key column.
        If TotalsColumn Then r1 = Schema.Sheet.range(modExcelRanges.xlMakeColumnRange(TotalsColumn, 1, Schema.endRow))
        cells = r1.Value

        totals = 0

        For i = 0 To nBands + 2
            BandData(i).vCount = 0
            BandData(i).vTotal = 0
            BandData(i).Stats.Clear()
        Next

        If bUI Then
            modStatus.StatusInit(False)
            modStatus.UpdateStatusPC(aaMsg(2698, "Stratifying", False), 0, Schema.endRow, "")
        End If

        For r = 2 To Schema.endRow

            ' A failing statement is skipped. If StratifyItem raises, i stays -1 and the row joins
            ' no band; a non-numeric total skips only the additions that fail.
            On Error Resume Next
            i = -1
            i = StratifyItem(r)
            If i >= 0 Then
                BandData(i).vCount = BandData(i).vCount + 1
                If TotalsColumn Then
                    BandData(i).vTotal = BandData(i).vTotal + cells(r, 1)
                    BandData(i).Stats.add(cells(r, 1))

                    ' Band nBands+2 collects every row that the totals logic handles.
                    BandData(nBands + 2).vCount = BandData(nBands + 2).vCount + 1
                    BandData(nBands + 2).vTotal = BandData(nBands + 2).vTotal + cells(r, 1)
                    BandData(nBands + 2).Stats.add(cells(r, 1))
                    totals = totals + cells(r, 1)
                End If
            End If

            On Error GoTo 0

            If bAddStrata Then
                If i >= 0 Then
                    strataCol(r, 1) = i
                Else
                    strataCol(r, 1) = ""
                End If
            End If

            If bUI Then
                If r Mod modRegistryUtils.xlaStatusFrequency(Schema.endRow) = 0 Then modStatus.UpdateStatusPC(aaMsg(2698, "Stratifying", False), r, Schema.endRow, "")
                If modStatus.bStatusCancel() Then Exit Function
            End If
        Next

        If bUI Then modStatus.UpdateStatusPC(aaMsg(2698, "Stratifying", False), Schema.endRow, Schema.endRow, "")

        For i = 0 To nBands + 2
            BandData(i).Stats.Complete()
            ' The outer bands and the accumulator have no configured bounds, so they take the min
            ' and max their Stats collected. The table rows for bands 0 and nBands+1 take their
            ' bounds from neighbouring bands instead.
            If i = 0 Or i > nBands Then
                BandData(i).vLow = BandData(i).Stats.min
                BandData(i).vHigh = BandData(i).Stats.max
            End If
        Next

        If bAddStrata Then
            rStrata.Value = strataCol
        End If
        cells = Nothing

        ' Example with nBands = 3: row 1 is the header, row 2 is band 0, rows 3 to 5 are bands 1
        ' to 3, row 6 is band 4 and row 7 holds totals.
        StratifiedCells = xlCreateRangeArray(nBands + 4, 6)

        StratifiedCells(1, 1) = aaMsg(2699, "StratumLower", False)
        StratifiedCells(1, 2) = aaMsg(2700, "StratumUpper", False)
        StratifiedCells(1, 3) = aaMsg(2701, "StratumCount", False)
        StratifiedCells(1, 4) = aaMsg(2702, "StratumCountPercent", False)
        StratifiedCells(1, 5) = aaMsg(2703, "StratumTotal.", False) & TotalsColumnName
        StratifiedCells(1, 6) = aaMsg(2704, "StratumPercent", False)
        StratifiedCells(nBands + 4, 1) = ""
        StratifiedCells(nBands + 4, 2) = aaMsg(1803, "Totals", False) ' "Totals"
        ' Counts every data row below the header, classified or not.
        StratifiedCells(nBands + 4, 3) = Schema.endRow - 1
        StratifiedCells(nBands + 4, 4) = 1
        StratifiedCells(nBands + 4, 5) = totals
        StratifiedCells(nBands + 4, 6) = 1

        r = 2
        For i = 0 To nBands + 1
            ' Band 0 has an open lower end and uses band 1's lower bound as its upper bound. The
            ' overflow band uses band nBands's upper bound as its lower bound.
            If i = 0 Then
                StratifiedCells(r, 1) = ""
                StratifiedCells(r, 2) = BandData(i + 1).vLow
            ElseIf i = nBands + 1 Then
                StratifiedCells(r, 1) = BandData(i - 1).vHigh
                StratifiedCells(r, 2) = ""
            Else
                StratifiedCells(r, 1) = BandData(i).vLow
                StratifiedCells(r, 2) = BandData(i).vHigh
            End If

            If BandData(i).vCount = 0 Then BandData(i).vCount = 0
            StratifiedCells(r, 3) = BandData(i).vCount

            ' Share of all data rows, capped at 1. For example, 25 rows out of endRow 101 gives 25
            ' / 100 = 0.25.
            percent = BandData(i).vCount / (Schema.endRow - 1)
            If percent > 1 Then percent = 1
            StratifiedCells(r, 4) = percent

            If BandData(i).vTotal = 0 Then BandData(i).vTotal = 0
            StratifiedCells(r, 5) = BandData(i).vTotal

            ' A band with no rows, or a zero grand total, gets 0 rather than a division.
            If BandData(i).vCount = 0 Or totals = 0 Then
                percent = 0
            Else
                percent = BandData(i).vTotal / totals
            End If
            If percent > 1 Then percent = 1
            StratifiedCells(r, 6) = percent
            r = r + 1
        Next

        ' After the loop, i is nBands+2 and r is nBands+4. This replaces the 1 in the totals row's
        ' last column with the accumulator's share of the totals.
        If BandData(i).vCount = 0 Or totals = 0 Then
            percent = 0
        Else
            percent = BandData(i).vTotal / totals
        End If
        If percent > 1 Then percent = 1
        StratifiedCells(r, 6) = percent

        Stratify = True

    End Function

    ''' <summary>
    ''' Returns the band index for sheet row r. Example with bands 0-100 and 100-200: -5 gives 0,
    ''' 150 gives 2, and 200 gives 3, the overflow band.
    ''' </summary>
    Private Function StratifyItem(ByVal r As Integer) As Integer

        Dim i As Integer
        Dim value As Object

        value = keyCells(r, 1)

        ' A value that cannot be compared with the bound raises an error to the caller.
        If value < BandData(1).vLow Then
            StratifyItem = 0
            Exit Function
        End If

        ' If no upper bound exceeds the value, the loop ends with i = nBands+1.
        For i = 1 To nBands
            If value < BandData(i).vHigh Then Exit For
        Next

        StratifyItem = i

    End Function

    ''' <summary>
    ''' Stratifies the run of adjacent rows whose keys equal the key at row Rec. Only adjacent rows
    ''' form one run, so the sheet must be ordered by these keys for each key to give one table. Rec
    ''' and the return value become the first row of the next run, or -1 at the end of the sheet;
    ''' the return is also -1 on cancel.
    ''' </summary>
    Public Function StratifyKey(ByVal StratKeys As clsSortColumns, ByRef Rec As Integer, ByVal LastKey As Object, ByVal CurrKey As Object, _
    Optional ByVal bUI As Boolean = False) As Integer

        StratifyKey = -1
        Dim i As Integer
        Dim nPop As Integer
        Dim totals As Double
        Dim percent As Double
        Dim value As Double
        Dim cols(6) As Integer
        Dim r As Integer

        For i = 1 To StratKeys.nKeys
            cols(i) = i
        Next

        Dim r1 As Excel.Range

        ' Key values come from the first nKeys columns of Sheet.
        r1 = Sheet.Range(modExcelRanges.xlMakeRange(1, 1, Schema.endRow, StratKeys.nKeys))
        StratKeys.cells = r1.Value
        r1 = Sheet.Range(modExcelRanges.xlMakeColumnRange(Column, 1, Schema.endRow))
        keyCells = r1.Value

        If TotalsColumn Then
            r1 = Sheet.Range(modExcelRanges.xlMakeColumnRange(TotalsColumn, 1, Schema.endRow))
            cells = r1.Value
        End If

        ' Both keys are loaded from row Rec, so they compare equal and the starting row is always
        ' counted.
        StratKeys.LoadKey(CurrKey, Rec, 0, False)

        StratKeys.LoadKey(LastKey, Rec, 0, False)

        nPop = 0
        totals = 0

        For i = 0 To nBands + 2
            BandData(i).vCount = 0
            BandData(i).vTotal = 0
            BandData(i).Stats.Clear()
        Next

        If bUI Then
            modStatus.StatusInit(False)
            modStatus.UpdateStatusPC(aaMsg(2705, "Stratifying ", False) & StratKeys.FieldValueList(",", CurrKey, Schema), Rec, Schema.endRow, "")
        End If

        Do While StratKeys.CompareKeys(CurrKey, LastKey, False, 0) = 0
            nPop = nPop + 1
            i = StratifyItem(Rec)
            BandData(i).vCount = BandData(i).vCount + 1

            BandData(nBands + 2).vCount = BandData(nBands + 2).vCount + 1
            If TotalsColumn Then
                On Error Resume Next
                ' A total that cannot be read counts as 0, but the row still counts.
                value = cells(Rec, 1)
                If Err.Number Then value = 0
                On Error GoTo 0

                BandData(i).vTotal = BandData(i).vTotal + value
                BandData(i).Stats.add(value)
                totals = totals + value

                BandData(nBands + 2).vTotal = BandData(nBands + 2).vTotal + value
                BandData(nBands + 2).Stats.add(value)
            End If

            Rec = Rec + 1
            ' Past the last row, -1 tells the caller there is no further run.
            If Rec > Schema.endRow Then
                Rec = -1
                Exit Do
            End If

            ' The previous row's key moves into LastKey before CurrKey loads the new row, so the
            ' loop compares consecutive rows.
            StratKeys.CopyKeys(CurrKey, LastKey, 0)
            StratKeys.LoadKey(CurrKey, Rec, 0, False)

            If bUI Then
                If Rec Mod modRegistryUtils.xlaStatusFrequency(Schema.endRow) = 0 Then modStatus.UpdateStatusPC(("Stratifying ") & StratKeys.FieldValueList(",", CurrKey, Schema), Rec, Schema.endRow, "")
                If modStatus.bStatusCancel() Then Exit Function
            End If

        Loop

        For i = 0 To nBands + 2
            BandData(i).Stats.Complete()
        Next

        cells = Nothing
        keyCells = Nothing
        StratifiedCells = xlCreateRangeArray(nBands + 4, 6)

        StratifiedCells(1, 1) = aaMsg(2699, "StratumLower", False)
        StratifiedCells(1, 2) = aaMsg(2700, "StratumUpper", False)
        StratifiedCells(1, 3) = aaMsg(2701, "StratumCount", False)
        StratifiedCells(1, 4) = aaMsg(2702, "StratumCountPercent", False)
        StratifiedCells(1, 5) = aaMsg(2703, "StratumTotal.", False) & TotalsColumnName
        StratifiedCells(1, 6) = aaMsg(2704, "StratumPercent", False)
        StratifiedCells(nBands + 4, 1) = ""
        StratifiedCells(nBands + 4, 2) = aaMsg(1803, "Totals", False)
        StratifiedCells(nBands + 4, 3) = nPop
        StratifiedCells(nBands + 4, 4) = 1
        StratifiedCells(nBands + 4, 5) = totals
        StratifiedCells(nBands + 4, 6) = 1

        r = 2
        For i = 0 To nBands + 1
            If i = 0 Then
                StratifiedCells(r, 1) = ""
                StratifiedCells(r, 2) = BandData(i + 1).vLow
            ElseIf i = nBands + 1 Then
                StratifiedCells(r, 1) = BandData(i - 1).vHigh
                StratifiedCells(r, 2) = ""
            Else
                StratifiedCells(r, 1) = BandData(i).vLow
                StratifiedCells(r, 2) = BandData(i).vHigh
            End If

            If BandData(i).vCount = 0 Then BandData(i).vCount = 0
            StratifiedCells(r, 3) = BandData(i).vCount

            ' The share is of this run's size; nPop is at least 1 because the starting row is
            ' always counted.
            percent = BandData(i).vCount / nPop
            If percent > 1 Then percent = 1
            StratifiedCells(r, 4) = percent

            If BandData(i).vTotal = 0 Then BandData(i).vTotal = 0
            StratifiedCells(r, 5) = BandData(i).vTotal

            If BandData(i).vCount = 0 Or totals = 0 Then
                percent = 0
            Else
                percent = BandData(i).vTotal / totals
            End If
            If percent > 1 Then percent = 1
            StratifiedCells(r, 6) = percent
            r = r + 1

        Next

        StratifyKey = Rec

    End Function

    ''' <summary>
    ''' Bands with a positive sample size first draw their record numbers. Rows are then walked in
    ''' order, and the k-th row falling into a band is selected when k is among that band's drawn
    ''' numbers. For example, drawn numbers 3 and 7 in band 2 select the 3rd and 7th rows classified
    ''' into band 2.
    ''' </summary>
    Function Sample(Optional ByVal bUI As Boolean = False) As Boolean

        Sample = False
        Dim s, i As Integer

        For i = 1 To nBands
            If BandData(i).vSampleSize > 0 Then BandData(i).GenerateSampleRecordNos()
        Next
        If BandData(0).vSampleSize > 0 Then BandData(0).GenerateSampleRecordNos()
        ' Band nBands+2 is never sampled because it only accumulates.
        If BandData(nBands + 1).vSampleSize > 0 Then BandData(nBands + 1).GenerateSampleRecordNos()

        Dim r1 As Excel.Range
        Dim r As Integer

        ' StratifyItem below reads keyCells, not this array.
        r1 = Schema.Sheet.range(modExcelRanges.xlMakeColumnRange(Column, 1, Schema.endRow))
        cells = r1.Value

        For i = 0 To nBands + 1
            Bands(i).vSampleCount = 0
            s = s + Bands(i).vSampleSize
        Next

        tSampleSize = s
        ' Indices run from 0 to s+1; row 1 holds the heading and rows 2 to s+1 hold up to s
        ' selections.
        SampleBands = New Object(s + 1, 1) {}

        bRecordsSelected = New Object(Schema.endRow) {}
        ' Index 1 is the header row, which is always marked.
        bRecordsSelected(1) = True

        SampleBands(1, 1) = aaMsg(2459, "Strata", False)

        Dim si As Integer
        Dim j As Object

        If bUI Then
            modStatus.StatusInit(False)
            modStatus.UpdateStatusPC(aaMsg(2706, "Sampling", False), 0, Schema.endRow, "")
        End If

        si = 1

        For r = 2 To Schema.endRow

            i = StratifyItem(r)
            BandData(i).vSampleCount = BandData(i).vSampleCount + 1
            For j = 1 To Bands(i).vSampleSize
                ' Indexing the band itself returns its j-th drawn record number.
                If BandData(i)(j) = BandData(i).vSampleCount Then
                    bRecordsSelected(r) = True
                    si = si + 1
                    SampleBands(si, 1) = i
                    Exit For
                End If
            Next

            If bUI Then
                If r Mod modRegistryUtils.xlaStatusFrequency(Schema.endRow) = 0 Then modStatus.UpdateStatusPC(aaMsg(2706, "Sampling", False), r, Schema.endRow, "")
                If modStatus.bStatusCancel() Then Exit Function
            End If
        Next

        cells = Nothing
        Sample = True

    End Function

End Class
