' Builds the banding, grouping and charting side of the stratify form. It draws clustered column
' charts from result ranges and keeps the group, sample, include-groups and chart check boxes
' mutually consistent. It fills the band grid either with a chosen number of bands or with a fixed
' interval, using the CurrentProfile low, high and range values, and it edits grid rows by
' clearing, deleting, inserting or copying them to a floating window. Band rows start at grid row
' 1 below the heading: column 0 holds the band number, column 1 the band's start and column 2 its
' end. The fill routines remember their last inputs in nStratifyAutoFillBands and
' StratifyAutoFillBandWidth.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports xl = Microsoft.Office.Interop.Excel

Partial Public Class frmStratify
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does nothing unless chkChart is checked. The chart's top-left corner is placed at cell (r,
    ''' c). It is 520 wide when c is 1 and 320 otherwise, always 360 high. rngData and legData are
    ''' read from index 1 up to nRngData.
    ''' </summary>
    Private Sub ChartStrat(Sheet As Excel.Worksheet, _
            Title As String, xtitle As String, nRngData As String, rngData() As String, legData() As String, rngXLabels As String, r As Integer, c As Integer)


        If Not chkChart.Checked Then Exit Sub

        Dim cht As Excel.ChartObject
        Dim icol As Integer
        Dim irow As Integer
        Dim w As Integer
        Dim h As Integer

        Dim cell As String = modExcelRanges.xlMakeCellRange(r, c)
        irow = wsFormulas(Sheet).Range(cell).Top
        icol = wsFormulas(Sheet).Range(cell).Left
        If c = 1 Then
            w = 520
            h = 360
        Else
            w = 320
            h = 360
        End If

        ' Sets row r to 372 points (360 + 12) so the chart fits inside its row with a margin.
        Sheet.Rows(r).RowHeight = h + 12
        cht = Sheet.ChartObjects.Add(icol, irow, w, h)

        'optional settings
        With cht
            ' From here on, a failing chart setting is ignored, and each later setting is still
            ' attempted.
            On Error Resume Next
            With .Chart
                .ChartType = xl.XlChartType.xlColumnClustered

                Dim i As Integer
                ' SetSourceData creates series 1 only; series 2 to nRngData are appended below one
                ' by one, each named from the matching legData entry.
                .SetSourceData(Source:=wsFormulas(Sheet).Range(rngData(1)), PlotBy:=xl.XlRowCol.xlColumns)
                .SeriesCollection(1).name = legData(1)
                .SeriesCollection(1).XValues = rngXLabels
                For i = 2 To nRngData
                    .SeriesCollection.Add(Source:=wsFormulas(Sheet).Range(rngData(i)), _
                                Rowcol:=xl.XlRowCol.xlColumns, _
                                SeriesLabels:=False, _
                                CategoryLabels:=False, _
                                Replace:=False)
                    .SeriesCollection(i).name = legData(i)
                Next i

                .HasDataTable = False
                .DisplayBlanksAs = xl.XlDisplayBlanksAs.xlZero
                .PlotVisibleOnly = False

                .HasTitle = True
                .ChartTitle.Text = Title
                .ChartTitle.Font.Bold = True
                .Axes(xl.XlAxisType.xlCategory, xl.XlAxisGroup.xlPrimary).HasTitle = True
                .Axes(xl.XlAxisType.xlCategory, xl.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = xtitle

                .Axes(xl.XlAxisType.xlValue, xl.XlAxisGroup.xlPrimary).HasTitle = True
                .Axes(xl.XlAxisType.xlValue, xl.XlAxisGroup.xlPrimary).AxisTitle.Characters.Text = ""
                .PlotArea.Fill.TwoColorGradient(Style:=MsoGradientStyle.msoGradientHorizontal, Variant:=1)
                .PlotArea.Fill.Visible = MsoTriState.msoTrue

                .PlotArea.Fill.ForeColor.SchemeColor = 2
                .PlotArea.Fill.BackColor.SchemeColor = 37

            End With
        End With
        ' Orientation is set on the application's active sheet, not on the Sheet argument.
        If bPaginateResultSheets Then
            With AddinModule.ExcelApp.ActiveSheet.PageSetup
                .Orientation = xl.XlPageOrientation.xlLandscape
            End With
        End If
    End Sub

    ''' <summary>
    ''' Grouping and sampling exclude each other. Checking chkGroup clears and disables chkSample
    ''' and opens the column picker, unless saved settings are being loaded. Unchecking re-enables
    ''' sampling only once StratifyDone is set, and also clears include-groups. Any change disables
    ''' cmdDone and resets bProfileClicked.
    ''' </summary>
    Private Sub chkGroup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkGroup.CheckedChanged

        bProfileClicked = False

        'clear
        cmdDone.Enabled = False

        If chkGroup.Checked = True Then
            If chkSample.Checked Then
                chkSample.Checked = False
            End If
            chkSample.Enabled = False
            chkIncludeGroups.Enabled = True
            If Not gLoadingSettings Then
                SelectGroups()
            End If
        Else
            If StratifyDone Then
                chkSample.Enabled = True
            End If
            If chkIncludeGroups.Checked = True Then
                chkIncludeGroups.Checked = False
            End If
            lblGroupColumns.Enabled = False
            chkIncludeGroups.Enabled = False
        End If
        EnableKeys()

    End Sub

    ''' <summary>
    ''' If the picker is cancelled and bClearOnCancel is set, unchecking chkGroup raises
    ''' chkGroup_CheckedChanged again, which runs its unchecked branch.
    ''' </summary>
    Private Sub SelectGroups(Optional bClearOnCancel As Boolean = True)

        If SelectGroupColumns(Me, wksSchema) Then
            ' The label shows the localized "Group By " text followed by the chosen fields from
            ' gSelectedKeys, separated by commas.
            lblGroupColumns.Text = aaMsg(1795, "Group By ", False) & gSelectedKeys.FieldList(",", wksSchema, True)
            lblGroupColumns.Enabled = True
        Else
            If bClearOnCancel Then
                chkGroup.Checked = False
                lblGroupColumns.Text = ""
                lblGroupColumns.Enabled = False
            End If
        End If
        Me.Select()

    End Sub

    Private Sub chkIncludeGroups_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkIncludeGroups.CheckedChanged
        ' Including group rows and charting exclude each other, so checking this box clears
        ' chkChart.
        If chkIncludeGroups.Checked = True Then
            chkChart.Checked = False
        End If
    End Sub


    Private Sub chkSample_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSample.CheckedChanged
        If chkSample.Checked = True Then
            cmdSample.Enabled = True
            txtSeed.Enabled = True
            lblSeed.Enabled = True
            ' Grid column 7 is shown (auto-sized) only while sampling is on; otherwise its width
            ' is set to 0 to hide it.
            Grid.AutoSizeCol(7)
            Grid.LeftCol = 3
        Else
            cmdSample.Enabled = False
            txtSeed.Enabled = False
            lblSeed.Enabled = False
            Grid.Cols(7).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Fills the grid with n contiguous bands, where n runs from 2 to xlMaxStratifyBands. Type 3
    ''' (date) bands are Int(range/n)+1 days wide. Type 2 (number) bands are sized from the range or
    ''' from jwCeiling with the increment field. For any other type, the increment field is the
    ''' width.
    ''' </summary>
    Private Sub cmdAutoFill_Click(sender As System.Object, e As System.EventArgs) Handles cmdAutoFill.Click

        Dim i As Integer, n As Integer, lastval As Object
        Dim w As Integer
        Dim dt As Date

        Dim bClear As Boolean

        'find out how many bands the user wants
        Dim s As String
        Dim wrn As String = aaMsg(3204, "The upper limit of each band will be rounded to the nearest value specified in the auto increment field.", False)
        s = InputBox(aaMsg(2392, "How Many Bands (Strata) Do You Want?", False) & vbLf & vbLf & wrn, aaMsg(2393, "Auto-Fill Bands", False), nStratifyAutoFillBands)
        Me.Select()
        ' An empty reply (Cancel) leaves the grid untouched.
        If s = "" Then
            Exit Sub
        End If
        If jwVal(s) <= 1 Or jwVal(s) > xlMaxStratifyBands Then
            jwMsgBox(aaMsg(2394, "You must enter a number between 2 and 64", False), True)
            Exit Sub
        End If

        Grid.BeginUpdate()
        ClearGrid()

        n = jwVal(s)
        nStratifyAutoFillBands = n

        lastval = 0
        If CurrentProfileColumnType = 3 Then
            dt = CurrentProfileDateLow
            w = Int(CurrentProfileDateRange / nStratifyAutoFillBands) + 1
        ElseIf CurrentProfileColumnType = 2 Then
            lastval = CurrentProfileNumberLow
            ' Example for a positive low with no increment: low 10, range 90, n 4 gives w =
            ' Int(100/4)+1 = 26. lastval is reset to 0, so the bands are 0-26, 26-52, 52-78 and
            ' 78-104.
            If lastval > 0 Then
                w = Int((CurrentProfileNumberRange + lastval) / nStratifyAutoFillBands) + 1
                lastval = 0
                If txtAutoIncr.Text <> "" Then
                    Dim incrval As Double = jwVal(txtAutoIncr.Text)
                    w = Int(jwCeiling(CurrentProfileNumberHigh, incrval) / nStratifyAutoFillBands)
                End If
            Else
                ' In this branch lastval keeps the (zero or negative) low value unless an
                ' increment is given. Example: low -50, range 250, n 5 gives w = 51, and lastval
                ' starts at -50.
                w = Int(CurrentProfileNumberRange / nStratifyAutoFillBands) + 1
                If txtAutoIncr.Text <> "" Then
                    Dim incrval As Double = jwVal(txtAutoIncr.Text)
                    w = Int((jwCeiling(CurrentProfileNumberHigh, incrval) + jwCeiling(-CurrentProfileNumberLow, incrval)) / nStratifyAutoFillBands)
                    lastval = -jwCeiling(-CurrentProfileNumberLow, incrval)
                End If
            End If
        Else
            lastval = 0
            w = jwVal(txtAutoIncr.Text)
        End If

        bClear = False

        For i = 1 To nStratifyAutoFillBands

            If CurrentProfileColumnType = 3 Then
                SetGrid(i, 0, i, False)
                SetGrid(i, 1, dt, False)
                SetGrid(i, 2, dt.AddDays(w), False)
                dt = dt.AddDays(w)
            Else

                SetGrid(i, 0, i, False)

                ' A band that would cross zero is cut at 0, and the next band starts at 0.
                ' Continuing the example above: -50 to 0, then 0 to 52 (lastval 1 + 51), then
                ' 52-103, 103-154 and 154-205.
                If bClear Then
                    bClear = False
                    SetGrid(i, 1, 0, False)
                    SetGrid(i, 2, lastval + w, False)

                ElseIf lastval < 0 And (lastval + w) >= 0 Then

                    SetGrid(i, 1, lastval, False)
                    SetGrid(i, 2, 0, False)
                    bClear = True

                Else

                    SetGrid(i, 1, lastval, False)
                    SetGrid(i, 2, lastval + w, False)

                End If

                ' lastval always advances by the full w, even when a band was cut at zero, so
                ' later bands keep their uncut boundaries.
                lastval += w

            End If
        Next

        AutoFitGrid()

        Grid.Row = 1
        Grid.Col = 1
        Grid.EndUpdate()

        bSaved = True

    End Sub


    ''' <summary>
    ''' Row 0 is the heading and is never cleared. With bLeaveStrata, the band bounds in columns 1
    ''' and 2 are kept, column 0 is set to an empty string, and columns 3-14 are cleared.
    ''' </summary>
    Private Sub ClearGrid(Optional ByVal bLeaveStrata As Boolean = False)

        Dim r As Integer
        Grid.BeginUpdate()
        For r = 1 To Grid.Rows.Count - 1    'leave heading
            ClearGridRow(r, bLeaveStrata)
        Next
        Grid.Row = 1
        Grid.Col = 1
        Grid.EndUpdate()

    End Sub

    Private Sub ClearGridRow(ByVal r As Integer, Optional ByVal bLeaveStrata As Boolean = False)

        Dim c As Integer

        If bLeaveStrata Then
            Grid(r, 0) = ""
            For c = 3 To 14
                Grid(r, c) = Nothing
            Next
        Else
            For c = 0 To 14
                Grid(r, c) = Nothing
            Next
        End If

    End Sub

    ''' <summary>
    ''' Blanks only columns 0 and 1 of sGrid, below its heading row.
    ''' </summary>
    Private Sub ClearSGrid()

        Dim r As Integer, c As Integer
        For r = 1 To sGrid.Rows.Count - 1   'leave heading
            For c = 0 To 1
                sGrid(r, c) = ""
            Next
        Next
        sGrid.Row = 1
        sGrid.Col = 1

    End Sub


    Private Sub cmdChartOptions_Click(sender As System.Object, e As System.EventArgs) Handles cmdChartOptions.Click

        ' No selection in lstTotals1 means no options dialog. The selected item is mapped to its
        ' schema column number, and the dialog is shown only if Initialize returns True.
        Dim GroupIndex As Integer = lstTotals1.SelectedIndex
        If GroupIndex < 0 Then Return
        Dim Column As Integer = wksSchema.ColumnNumber(lstTotals1.Items.Item(GroupIndex), True)
        Dim f As New frmStratifyChartOptions
        PositionForm(f, 0)
        If f.Initialize(Column, lstTotals1.Text, Me) Then
            f.ShowDialog()
        Else
            f = Nothing
        End If
        Me.Select()

    End Sub


    Private Sub cmdDelete_Click(sender As System.Object, e As System.EventArgs) Handles cmdDelete.Click

        'the idea is that the number of selected rows depends on the location of the selection cursor within the selected range

        Dim c1 As Integer, c2 As Integer, r1 As Integer, r2 As Integer
        Dim r As Integer

        If MsgBox(aaMsg(1823, "Are you sure?", False), MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, aaMsg(1824, "Confirm", False)) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        ' Orders the anchor row and the cursor row, so the deletion covers r1..r2 whichever way
        ' the selection was dragged.
        If Grid.RowSel > Grid.Row Then
            r1 = Grid.Row
            r2 = Grid.RowSel
        Else
            r2 = Grid.Row
            r1 = Grid.RowSel
        End If

        If Grid.ColSel >= Grid.Col Then
            c1 = Grid.Col
            c2 = Grid.ColSel
        Else
            c2 = Grid.Col
            c1 = Grid.ColSel
        End If

        For r = r1 To r2
            ' Row r1 is deleted each time because every deletion shifts the following rows up. For
            ' example, a selection of rows 3-5 deletes row 3 three times.
            GridDeleteRow(r1)
        Next


        Grid.Row = r1
        Grid.Col = 1

    End Sub

    ''' <summary>
    ''' Removes row r by copying every following row up one place and blanking the last row, so the
    ''' row count does not change. Column 0 is then renumbered 1..n over all rows, including the
    ''' blanked last row.
    ''' </summary>
    Private Sub GridDeleteRow(ByVal r As Integer)

        Dim i As Integer, j As Integer

        For i = r To Grid.Rows.Count - 2
            For j = 0 To Grid.Cols.Count - 1
                Grid(i, j) = Grid(i + 1, j)
            Next
        Next
        For j = 0 To Grid.Cols.Count - 1
            Grid(Grid.Rows.Count - 1, j) = ""
        Next
        For i = 1 To Grid.Rows.Count - 1
            Grid(i, 0) = i
        Next

    End Sub

    ''' <summary>
    ''' Builds bands of a fixed interval s, where s must be greater than 1. Number bands start at
    ''' the profile low, or at 0 when the low is positive, and continue until a band end passes the
    ''' high. Example: low -15, high 40, s 20 gives -15-5, 5-25 and 25-45.
    ''' </summary>
    Private Sub cmdFixedBands_Click(sender As System.Object, e As System.EventArgs) Handles cmdFixedBands.Click

        Dim dt As Date, n As Object, i As Integer
        Dim s As String

        Dim w As Integer = StratifyAutoFillBandWidth
        s = InputBox(aaMsg(2396, "Enter Desired Band Interval", False), aaMsg(2393, "Auto-Fill Bands", False), w)
        Me.Select()
        If s = "" Then
            Exit Sub
        End If
        If jwVal(s) <= 1 Then
            jwMsgBox(aaMsg(2397, "You must enter > 1", False), True)
            Exit Sub
        End If

        Grid.BeginUpdate()
        ClearGrid()

        s = jwVal(s)
        StratifyAutoFillBandWidth = s

        If CurrentProfileColumnType = 2 Then
            n = CurrentProfileNumberLow
            If n > 0 Then n = 0
            For i = 1 To xlMaxStratifyBands
                SetGrid(i, 0, i, False)
                SetGrid(i, 1, n, False)
                SetGrid(i, 2, n + s, False)
                n += s

                If n > CurrentProfileNumberHigh Then Exit For

            Next
            ' i exceeds xlMaxStratifyBands only when the loop ran to the end without reaching the
            ' high value, so the bands were cut off at the maximum.
            If i > xlMaxStratifyBands Then
                jwMsgBox(aaMsg(2398, "Warning: The band interval specified resulted in more than ", False) & xlMaxStratifyBands & aaMsg(2399, " bands. Only the first ", False) _
                    & xlMaxStratifyBands & aaMsg(2400, " will be used.", False), True)
            End If
        Else
            ' Every profile type other than 2 is filled as dates, stepping s days from the low
            ' date until a band end passes the high date.
            dt = CurrentProfileDateLow
            For i = 1 To xlMaxStratifyBands
                SetGrid(i, 0, i, False)
                SetGrid(i, 1, dt, False)
                dt = dt.AddDays(s)
                SetGrid(i, 2, dt, False)
                If dt > CurrentProfileDateHigh Then Exit For
            Next
            If i > xlMaxStratifyBands Then
                jwMsgBox(aaMsg(2398, "Warning: The band interval specified resulted in more than ", False) & xlMaxStratifyBands & aaMsg(2399, " bands. Only the first ", False) _
                    & xlMaxStratifyBands & aaMsg(2400, " will be used.", False), True)
            End If
        End If

        AutoFitGrid()
        Grid.Row = 1
        Grid.Col = 1
        Grid.EndUpdate()

        bSaved = True

    End Sub


    Private Sub cmdFloatGrid_Click(sender As System.Object, e As System.EventArgs) Handles cmdFloatGrid.Click

        Dim r As Integer, c As Integer

        ' Refuses to open until bProfileClicked has been set.
        If Not bProfileClicked Then
            jwMsgBox(aaMsg(2401, "You have not performed a stratification yet", False), True)
            Exit Sub
        End If

        Dim f As New frmStratifyGrid
        If f.Initialize() Then

            For c = 0 To Grid.Cols.Count - 1
                f.Grid.Cols(c).Width = Grid.Cols(c).Width
            Next

            ' Row 0 is copied into the heading that the floating grid already has, and a new row
            ' is added before copying each later row. Only columns 0-14 are copied.
            For r = 0 To Grid.Rows.Count - 1
                If r > 0 Then
                    f.Grid.Rows.Add()
                End If
                f.Grid.Row = r
                For c = 0 To 14
                    f.Grid(r, c) = Grid(r, c)
                    f.Grid.Col = c
                Next
            Next

            f.Grid.Row = 0
            f.Grid.Col = 1
            f.Show()
        End If

    End Sub

    Private Sub cmdInsert_Click(sender As System.Object, e As System.EventArgs) Handles cmdInsert.Click

        Dim i As Integer, r As Integer

        ' A blank row is inserted above the top row of the current selection, so the grid grows by
        ' one row.
        If Grid.RowSel > Grid.Row Then
            r = Grid.Row
        Else
            r = Grid.RowSel
        End If
        Grid.Rows.Insert(r)

        ' After the insert, column 0 is renumbered with locale-formatted "#,##0" text so the band
        ' numbers stay sequential.
        For i = 1 To Grid.Rows.Count - 1
            SetGrid(i, 0, Format(i, xlLocaleFormat("#,##0")), False)
        Next

        Grid.Row = r
        Grid.Col = 1


    End Sub


End Class
