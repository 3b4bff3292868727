' Handles the stratification grid and the sample command: clearing a block of cells, editing band
' limits and sample sizes, resetting the form, and drawing a stratified random sample into Excel.
' cmdSample_Click requires StratifyDone and reads each row's sample size (column 7) and population
' (column 3) into Strat. It then seeds the random generator, has Strat.Sample flag rows in
' bRecordsSelected, and copies those rows through wksSchema with a text header. Only columns 1, 2
' and 7 can be edited. After each edit, GridNextCol moves the cursor and fills blank cells from
' the previous value. Reset clears StratifyDone, which blocks sampling until the next
' stratification.
Imports Microsoft.Office.Interop

Partial Public Class frmStratify
    Inherits System.Windows.Forms.Form

#Region "  Decls"

#End Region
#Region "Sample"
    Private Sub cmdClear_Click(sender As Object, e As EventArgs) Handles cmdClear.Click
        Dim lcol1, lcol2, lrow1, lrow2 As Integer
        Dim NumRows, NumCols As Integer
        'determine ranges order
        If Grid.RowSel > Grid.Row Then
            lrow1 = Grid.Row
            lrow2 = Grid.RowSel
        Else
            lrow2 = Grid.Row
            lrow1 = Grid.RowSel
        End If
        If Grid.ColSel > Grid.Col Then
            lcol1 = Grid.Col
            lcol2 = Grid.ColSel
        Else
            lcol2 = Grid.Col
            lcol1 = Grid.ColSel
        End If
        NumRows = lrow2 - lrow1 + 1
        NumCols = lcol2 - lcol1 + 1

        For i As Integer = lrow1 To lrow2
            ' Row 0 is skipped, matching the other handlers, which treat only rows above 0 as data
            ' rows.
            If i <> 0 Then
                For j As Integer = lcol1 To lcol2
                    SetGrid(i, j, "", False)
                Next
            End If
        Next
    End Sub

    Public Sub cmdSample_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles cmdSample.Click
        Dim txtOutput As String
        Dim wsNew As Excel.Worksheet
        Dim wsActive As Excel.Worksheet
        Dim AppendOutputToOpenSheet As Boolean
        Dim sNewSheetName As String
        Dim seed As Integer
        Dim i As Integer
        Dim nSampleSize As Integer
        Dim nPop As Integer
        Dim Schema As clsWorksheetSchema
        Dim NumBandsSampling As Integer

        ' Sample sizes are stored on Strat's bands, so a stratification must exist first.
        If Not StratifyDone Then
            jwMsgBox(aaMsg(2401, "You have not performed a stratification yet", False), True)
            Exit Sub
        End If
        '
        seed = jwVal(txtSeed.Text)
        'invalid seed error
        If seed <= 0 Then
            jwMsgBox(aaMsg(2270, "The seed must be positive.", False), True)
            Exit Sub
        End If
        'generate seeds
        Static Dum
        ' Calling Rnd with a negative argument before Randomize makes the sequence repeatable, so
        ' the same seed (for example 123) always draws the same sample.
        Dum = Rnd(-1)
        Randomize(seed)
        '
        NumBandsSampling = 0
        'validate sample sizes
        For i = 1 To Strat.nBands + 2
            ' Reset each pass so a blank or unreadable cell counts as 0 and does not keep the
            ' previous row's value.
            nSampleSize = 0
            nPop = 0
            ' A blank or non-numeric cell raises a conversion error here; it is ignored and the
            ' value stays 0.
            On Error Resume Next
            nSampleSize = Grid.Item(i, 7)
            nPop = Grid.Item(i, 3)
            On Error GoTo 0
            ' Rejects a negative size or one above the population; a size of 12 against a count of
            ' 10 stops the command.
            If nSampleSize < 0 Or nSampleSize > nPop Then
                jwMsgBox(aaMsg(2411, "For strata # ", False) & i & aaMsg(2412, ", the sample size may not exceed the population count.", False), True)
                Exit Sub
            Else
                If nSampleSize <> 0 Then NumBandsSampling = NumBandsSampling + 1
                'store sample size
                If i <= Strat.nBands Then
                    Strat.Item(i).vSampleSize = nSampleSize
                ElseIf i = Strat.nBands + 1 Then
                    Strat(0).vSampleSize = nSampleSize
                Else
                    Strat(Strat.nBands + 1).vSampleSize = nSampleSize
                End If
            End If
        Next i
        ' At least one row must ask for items; focus moves to the first sample-size cell.
        If NumBandsSampling = 0 Then
            jwMsgBox(aaMsg(2413, "You have not specified any sample sizes", False), True)
            Grid.Row = 1
            Grid.Col = 7
            Grid.Select()
            Exit Sub
        End If

        ' The form stays hidden while Excel works, so every later exit path must show it again.
        Me.Hide()

        xlScreenRefresh(False, False, False)
        'Get the new Sheet
        AppendOutputToOpenSheet = chkAppendOutputToSheet.Checked
        sNewSheetName = wksSchema.SelectSheet(aaMsg(2287, "Sample Of", False), AppendOutputToOpenSheet, "", False)
        ' An empty name means no sheet was chosen, so the form and screen updating are restored.
        If sNewSheetName = "" Then
            Me.Show()
            xlScreenRefresh(True, False, False)
            Me.Select()
            Exit Sub
        End If
        xlAddinStatus = 2
        xlActivateSelectedSheet("", "")

        wsActive = Nothing
        ' When appending, the open sheet is remembered and the sample is built on a temporary
        ' sheet, which is copied back onto it further down.
        If AppendOutputToOpenSheet Then
            wsActive = AddinModule.ExcelApp.ActiveSheet
            wsNew = xlCreateTempSheet()
        Else
            wsNew = AddinModule.ExcelApp.ActiveSheet
        End If

        StatusInit(False)
        UpdateStatusPC(aaMsg(2414, "Selecting Sample", False), 0, wksSchema.nRows, "")

        ' Sample fills bRecordsSelected, which Copy uses to pick the rows; if Sample returns
        ' False, nothing is copied.
        If Strat.Sample(True) Then
            wksSchema.Copy(Strat.bRecordsSelected, wsNew, aaMsg(2415, "Copying Selected Rows", False), True, False)
        End If

        txtOutput = THISAPP & aaMsg(2416, " Stratified Sample", False) & vbLf
        txtOutput = txtOutput & aaMsg(1789, "From ", False) & wksSchema.sBookName & "!" & wksSchema.sSheetName & vbLf
        txtOutput = txtOutput & aaMsg(2985, "Stratify Column ", False) & lstTotals.Text & vbLf
        txtOutput = txtOutput & aaMsg(2280, "Seed ", False) & seed & vbLf
        txtOutput = txtOutput & aaMsg(2418, "Bands ", False) & Strat.nBands & vbLf
        ' Only bands with a positive sample size are listed, and the two extra rows are not
        ' listed.
        For i = 1 To Strat.nBands
            If Strat.Item(i).vSampleSize > 0 Then
                txtOutput = txtOutput & aaMsg(2419, "Items from band ", False) & i & " = " & Strat.Item(i).vSampleSize
                txtOutput = txtOutput & " (" & Strat.Item(i).vLow & " - " & Strat.Item(i).vHigh & ")" & vbLf
            End If
        Next i
        ' A fresh schema over the active output sheet counts the rows actually copied for the
        ' header.
        Schema = New clsWorksheetSchema
        If Schema.Init("", "", False, True, True) Then
            txtOutput = txtOutput & aaMsg(1796, "# Rows: ", False) & Schema.nRows & vbLf
            txtOutput = txtOutput & "//"
            Schema.FormatSheet(1, 1, False, txtOutput, True, True, True, True, False)
        End If

        If AppendOutputToOpenSheet Then Schema.CopySheet(wsActive, True, True, True, True, False)
        xlScreenRefresh(True, False, False)
        ' Restores the add-in status that was set to 2 while the sheet work ran.
        xlAddinStatus = 1
        oResources.SetCurrentSheet("")

        EmitScriptSample()
        Me.Show()
        StatusDone()
    End Sub
#End Region
#Region "Reset"
    Private Sub cmdReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdReset.Click
        ClearGrid(False)
        bProfileClicked = False
        cmdDone.Enabled = False
        chkSample.Checked = False
        cmdSample.Enabled = False

        ' A zero width hides the sample-size column until a new stratification shows it.
        Grid.Cols(7).Width = 0
        StratifyDone = False
        bProfileClicked = False
        chkIncludeGroups.Checked = False
        chkIncludeGroups.Enabled = False
        Grid.TopRow = 0
        Grid.LeftCol = 0
    End Sub
#End Region
    ''' <summary>
    ''' Moves the cursor after an edit and fills the next cell so that adjacent bands share a limit.
    ''' </summary>
    Private Sub GridNextCol()
        Dim oLastTitle As Object
        Dim oLastContent As Object
        ' Skipped while the form fills the grid, so loading data does not move the cursor.
        If Initializing Then Exit Sub
        If Grid.Col < 2 Then
            oLastTitle = Grid.GetData(Grid.Row, Grid.Col)
            If oLastTitle Is Nothing Then Exit Sub
            Grid.Col = 2
            oLastContent = Grid.GetData(Grid.Row, Grid.Col)
            ' The upper limit is filled by AutoIncrement from the lower limit only when
            ' auto-increment has text and the cell is still blank.
            If txtAutoIncr.Enabled And txtAutoIncr.Text <> "" And IsCellBlank(oLastContent) Then Grid.Item(Grid.Row, Grid.Col) = AutoIncrement(oLastTitle.ToString, txtAutoIncr.Text)
        Else
            If Grid.Row < (Grid.Rows.Count - 1) Then
                oLastContent = Nothing
                ' Only a column 2 value is captured, so moving from column 7 carries nothing down.
                If Grid.Col <= 2 Then
                    oLastContent = Grid.GetData(Grid.Row, Grid.Col)
                End If
                ' Editing sample sizes stays in column 7; otherwise the cursor returns to the next
                ' row's lower limit.
                If Grid.Col <> 7 Then
                    Grid.Col = 1
                End If
                Grid.Row = Grid.Row + 1
                If Grid.Rows(Grid.Row).IsVisible = False Then
                    ' Scrolls two rows when the new row is off-screen.
                    Grid.TopRow = Grid.TopRow + 2
                End If
                ' For example, 500 typed as row 3's upper limit becomes row 4's blank lower limit.
                If Not IsCellBlank(oLastContent) And IsCellBlank(Grid.Item(Grid.Row, Grid.Col)) Then Grid.Item(Grid.Row, Grid.Col) = oLastContent.ToString()
            End If
        End If
    End Sub

    Private Sub Grid_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.AfterEdit
        GridNextCol()
        Grid.AutoSizeCol(e.Col)
    End Sub

    Private Sub Grid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles Grid.BeforeEdit
        ' Other columns are cancelled so they cannot be typed into.
        If e.Col <> 1 And e.Col <> 2 And e.Col <> 7 Then
            e.Cancel = True
        End If
    End Sub
    Private Sub Grid_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Grid.Click

        'if we are profiling the stratification table
        If CurrentProfileColumnType = 3 Then
            ' Rows above 0 in columns 1, 2 and 7 get a default value on click before editing
            ' starts.
            If (Grid.MouseCol = 7 Or Grid.MouseCol = 1 Or Grid.MouseCol = 2) And Grid.MouseRow > 0 Then
                If Grid.MouseCol = 2 And IsCellBlank(Grid.Item(Grid.MouseRow, Grid.MouseCol)) Then
                    Grid.Item(Grid.MouseRow, Grid.MouseCol) = AutoIncrement(CType(Grid.Item(Grid.MouseRow, Grid.MouseCol - 1), String), txtAutoIncr.Text)
                End If
                If Grid.MouseCol = 1 And IsCellBlank(Grid.Item(Grid.MouseRow, Grid.MouseCol)) Then
                    ' A blank lower limit takes the previous row's upper limit; row 1 has no row
                    ' above it.
                    If Grid.MouseRow > 1 Then
                        Grid.Item(Grid.MouseRow, Grid.MouseCol) = Grid.Item(Grid.MouseRow - 1, 2)
                    End If
                End If
                'Call GridEdit Before allowing sample size to be entered
                If Grid.MouseCol = 7 Then
                    Call GridEdit(0, True)
                Else
                    Call GridEdit(0, False)
                End If
                ' Leaving here skips the statistics update below.
                Exit Sub
            End If
        Else
            'if we are profiling something else (probably the scanned stratification column in the spreadsheet)
            If Grid.MouseRow > 0 Then
                If Grid.MouseCol = 1 Or Grid.MouseCol = 2 Or Grid.MouseCol = 7 Then
                    Call GridEdit(0, False)
                End If
            End If
        End If

        'if the grid is at a resulting stratification
        If StratifyDone Then
            ' Clicking a band's row header shows that band's statistics, passing the row number
            ' negated.
            If Grid.MouseCol = 0 And Grid.MouseRow > 0 And Grid.MouseRow <= Strat.nBands Then
                UpdateStatsFrame(-Grid.Row)
            End If
        End If

    End Sub
End Class
