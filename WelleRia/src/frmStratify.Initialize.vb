' Prepares the stratify form for use. Initialize loads the worksheet schema, resets the
' chart-column state and aligns the grid, then restores saved auto-fill settings and fills the
' totals and sort-key lists from the schema columns. After that it sets control states, draws the
' header, colours, fits and homes the grid, and clears Initializing. EnableKeys sets the button
' states from the auto-fill and chart options and builds the group-by label from GetKeyFieldList.
Imports C1.Win.C1FlexGrid
Partial Public Class frmStratify
    Inherits System.Windows.Forms.Form

    Public WithEvents cmbTSortCol As System.Windows.Forms.ComboBox
    Public WithEvents cmbSSortCol As System.Windows.Forms.ComboBox
    Public WithEvents cmbPSortCol As System.Windows.Forms.ComboBox
    Public WithEvents lstTotals As System.Windows.Forms.ComboBox
    Public WithEvents lstTotals1 As System.Windows.Forms.ComboBox
    Public WithEvents sGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents Grid As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents txtAutoIncr As System.Windows.Forms.TextBox
    Public WithEvents optAutoFillN As System.Windows.Forms.RadioButton
    Public WithEvents optAutoFillFixed As System.Windows.Forms.RadioButton
    Public WithEvents txtSeed As System.Windows.Forms.TextBox
    Public WithEvents chkAppendOutputToSheet As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludeTotals As System.Windows.Forms.CheckBox
    Public WithEvents chkIncludeGroups As System.Windows.Forms.CheckBox
    Public WithEvents chkSample As System.Windows.Forms.CheckBox
    Public WithEvents chkChart As System.Windows.Forms.CheckBox
    Public WithEvents chkGroup As System.Windows.Forms.CheckBox
    Public WithEvents optTSortD As System.Windows.Forms.RadioButton
    Public WithEvents optTSortA As System.Windows.Forms.RadioButton
    Public WithEvents optSSortD As System.Windows.Forms.RadioButton
    Public WithEvents optSSortA As System.Windows.Forms.RadioButton
    Public WithEvents optPSortD As System.Windows.Forms.RadioButton
    Public WithEvents optPSortA As System.Windows.Forms.RadioButton
    Public WithEvents dtp As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Puts the current cell at row 1, column 1 and scrolls the grid back to its top-left corner;
    ''' Initialize calls this after the grid has been filled and fitted.
    ''' </summary>
    Private Sub GridHome()
        Grid.Col = 1
        Grid.Row = 1
        Grid.TopRow = 0
        Grid.LeftCol = 0                    'make sure the grid is scrolled horizontally all the way to the left.
    End Sub

    ''' <summary>
    ''' Returns False at the first failing prerequisite (form setup, schema load or service level),
    ''' skipping every later step, so Initializing is not cleared on failure.
    ''' </summary>
    Function Initialize() As Boolean

        If Not adFormInitialize(Me, True) Then Return False

        If Not wksSchema.Init("", "", False, False, True) Then Return False

        If Not ServiceLevelCheck(gServiceLevelFull) Then Return False

        bSaved = True
        bPage1 = True

        Dim i As Integer
        ' All eight chart-column slots start at -1 with a count of zero, so no strata column is
        ' charted until one is chosen.
        For i = 1 To 8
            StratifyChartColumns(i) = -1
        Next
        nStratifyChartColumns = 0

        Grid.Col = 0
        Grid.Row = 0
        Grid.Cols(0).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(1).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(2).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(3).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(4).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(5).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(6).TextAlign = TextAlignEnum.RightCenter
        Grid.Cols(7).TextAlign = TextAlignEnum.RightCenter
        ' A width of zero hides column 7 from view while it stays in the grid.
        Grid.Cols(7).Width = 0

        sGrid.Cols(0).TextAlign = TextAlignEnum.LeftCenter          'Left Align the Strata Grid
        sGrid.Cols(1).TextAlign = TextAlignEnum.LeftCenter

        ' When no value is saved, the defaults are 10 bands, a band width of 1000, an increment of
        ' "1000" and charting on.
        nStratifyAutoFillBands = xlaGetSetting(SettingsType, "AutoFillBands", 10, True)              'read persisted settings.
        StratifyAutoFillBandWidth = xlaGetSetting(SettingsType, "AutoFillBandWidth", 1000, True)
        txtAutoIncr.Text = xlaGetSetting(SettingsType, "AutoIncrement", "1000", False)
        chkChart.Checked = xlaGetSettingChecked("Settings", "ChartStrata", True)

        Grid.Row = 1 : Grid.Col = 1                 'In case sDone set to False, home the cell pointer after grid fills.

        lstTotals.Items.Clear()
        lstTotals1.Items.Clear()
        ' lstTotals1 gets a None entry first, and the loop below adds only numeric schema columns
        ' to it.
        lstTotals1.Items.Add(aaMsg(2391, "-- None --", False))       '"-- None --"

        'Populate all cols in the ListBox lstTotals with column headers from the Schema
        cmbPSortCol.Items.Add(aaMsg(1771, "None", False))       'Sort keys
        ' Each sort combo holds None at index 0, so schema column n lands at index n in all three.
        cmbSSortCol.Items.Add(aaMsg(1771, "None", False))
        cmbTSortCol.Items.Add(aaMsg(1771, "None", False))
        For nCol As Integer = 1 To wksSchema.nDataCols
            lstTotals.Items.Add(wksSchema.ColumnName(nCol, False))
            If wksSchema.iColTypes(nCol) = aaColumnType.eDataColType_Number Then lstTotals1.Items.Add(wksSchema.ColumnName(nCol, False))
            cmbPSortCol.Items.Add(wksSchema.ColumnName(nCol, False))
            cmbSSortCol.Items.Add(wksSchema.ColumnName(nCol, False))
            cmbTSortCol.Items.Add(wksSchema.ColumnName(nCol, False))
        Next nCol

        'Fill in Settings dialog defaults
        lstTotals.SelectedIndex = GetMostRecentComboboxIndex(Me, lstTotals)

        ' Runs after chkChart is restored and the sort lists are filled, so the button states and
        ' group label match the loaded settings.
        EnableKeys()

        'Default Random Seed to Number of Seconds After Midnight so different each time you run it
        txtSeed.Text = Int(Microsoft.VisualBasic.Timer)


        GridHeader(0)

        'Colorize the scratch grid
        ColorCells()

        AutoFitGrid()

        GridHome()

        EmitScriptInit()

        ' Reached only when every earlier step succeeded.
        Initializing = False

        Return True

    End Function

    ''' <summary>
    ''' Exactly one of cmdAutoFill and cmdFixedBands is enabled. Checking Chart also unchecks
    ''' Include Groups, while an unchecked Chart leaves it alone. The group label is rewritten only
    ''' when Group is checked.
    ''' </summary>
    Public Sub EnableKeys()
        If optAutoFillN.Checked Then
            cmdAutoFill.Enabled = True
            cmdFixedBands.Enabled = False
        Else
            cmdAutoFill.Enabled = False
            cmdFixedBands.Enabled = True
        End If

        If chkGroup.Checked Then lblGroupColumns.Text = aaMsg(1795, "Group By ", False) & GetKeyFieldList()
        If chkChart.Checked Then
            cmdChartOptions.Enabled = True
            chkIncludeGroups.Checked = False
        Else
            cmdChartOptions.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Joins the primary, secondary and tertiary sort keys in that order, skipping any combo that
    ''' is empty or shows None, and adds a comma only after an earlier key. For example, primary
    ''' "Region" descending, secondary None and tertiary "Year" ascending give "Region/D,Year"; if
    ''' all three are None the result is "".
    ''' </summary>
    Private Function GetKeyFieldList() As String
        Dim sKeyFieldList As String = ""
        If cmbPSortCol.Text <> "" And cmbPSortCol.Text <> aaMsg(1771, "None", False) Then                         'Sort keys
            sKeyFieldList = sKeyFieldList & cmbPSortCol.Text
            If optPSortD.Checked Then sKeyFieldList = sKeyFieldList & "/D"
        End If
        If cmbSSortCol.Text <> "" And cmbSSortCol.Text <> aaMsg(1771, "None", False) Then
            sKeyFieldList = sKeyFieldList & If(sKeyFieldList = "", "", ",") & cmbSSortCol.Text
            If optSSortD.Checked Then sKeyFieldList = sKeyFieldList & "/D"
        End If
        If cmbTSortCol.Text <> "" And cmbTSortCol.Text <> aaMsg(1771, "None", False) Then
            sKeyFieldList = sKeyFieldList & If(sKeyFieldList = "", "", ",") & cmbTSortCol.Text
            If optTSortD.Checked Then sKeyFieldList = sKeyFieldList & "/D"
        End If

        Return sKeyFieldList
    End Function

End Class
