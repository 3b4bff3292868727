' Runs a dialog that adds one calculated column to the worksheet that wksSchema describes. The
' column can hold a builder formula, an IF of a condition with true and false values, row numbers,
' random integers, a running total of a money column, or a days difference between two date
' columns. Initialize inserts a hidden placeholder column headed adTempColumn at the selected
' column. cmdAdd_Click builds the new column after the data, cuts it onto that placeholder,
' deletes the emptied source column and formats the result. Formula text comes from
' frmBuildCriteria dialogs through gBuilderExpression, and each add is saved to a recent-formula
' list and emitted as a macro script before the form closes.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Public Class frmAddCalculatedColumns
    ''' <summary>
    ''' Key under which ScriptEmitInit, ShowSettingsMenu and ScriptEmitFormSettings file this form's
    ''' recorded settings and script.
    ''' </summary>
    Private Const SettingsType As String = "frmAddCalculatedColumns"
    ''' <summary>
    ''' One builder form per formula text box: txtCriteria, txtIf, txtIfTrue and txtIfFalse. Each is
    ''' recreated on every button click.
    ''' </summary>
    Private p_frmCriteria As frmBuildCriteria
    Private p_frmCriteriaIf As frmBuildCriteria
    Private p_frmCriteriaIfTrue As frmBuildCriteria
    Private p_frmCriteriaIfFalse As frmBuildCriteria

    ''' <summary>
    ''' Holds "name=criteria" strings for the recent-formula combo box. It is restored in Initialize
    ''' and saved in the FormClosing handler.
    ''' </summary>
    Private mru As New clsMRU
    ''' <summary>
    ''' Besides sizing UndoCols, this value caps a column name derived from a builder expression at
    ''' its first 32 characters.
    ''' </summary>
    Private Const maxUndoCols As Integer = 32
    Private UndoCols(maxUndoCols) As Integer, nUndoCols As Integer


    ''' <summary>
    ''' Filled by xlTranslateCriteria while the formula is translated, then passed to
    ''' ScriptEmitRequiredFields so the recorded script lists the fields the formula uses.
    ''' </summary>
    Dim nRequiredFields As Integer
    Dim RequiredFields As Object
    ''' <summary>
    ''' Random range read from the text boxes in cmdAdd_Click; To must be greater than From.
    ''' </summary>
    Dim rndFrom As Integer, rndTo As Integer

    ''' <summary>
    ''' Worksheet column that was selected when the form opened. It receives the hidden placeholder
    ''' column and, after an add, the finished calculated column.
    ''' </summary>
    Dim InsertColumn As Integer
    ''' <summary>
    ''' While True, the combo box selection handlers return at once, so reloading lists or restoring
    ''' settings does not rewrite the column name or criteria.
    ''' </summary>
    Dim Initializing As Boolean = True

    ''' <summary>
    ''' Returns False and stops if the form setup, the schema load or the placeholder insert fails.
    ''' On success it loads saved settings, the recent list and the column combo boxes.
    ''' </summary>
    Public Function Initialize() As Boolean
        ' Initialize method

        If Not adFormInitialize(Me, True) Then
            Initialize = False
            Exit Function
        End If

        ' Loads the active worksheet's layout into wksSchema; every later column lookup, row count
        ' and insert relies on it.
        If Not wksSchema.Init("", "", False, False, True) Then
            Initialize = False
            Exit Function
        End If

        ' Sized to the maximum column count so xlTranslateCriteria has room to record every field
        ' a formula refers to.
        ReDim RequiredFields(xlaMaxCols)

        cmdFormula.Text = ""

        nUndoCols = 0
        ' The column is taken from the current Excel selection, so the placeholder goes where the
        ' user was working.
        InsertColumn = ExcelApp.Selection.Column()

        ' Screen updating is turned off around the insert and turned back on along both the
        ' failure path and the success path.
        xlScreenRefresh(False, False, False)

        ' Inserts one column at InsertColumn spanning rows 1 to endRow, shifting the existing data
        ' right.
        If Not xlInsertColumn(wksSchema.Sheet, InsertColumn, 1, wksSchema.endRow, Nothing, "") Then
            xlScreenRefresh(True, False, False)
            jwMsgBox(aaMsg(3169, "Can't insert column.", False), True)
            Initialize = False
            Exit Function
        Else
            ' The sheet is now one column wider, so endCol is moved up to keep the schema in line
            ' with it.
            wksSchema.endCol = wksSchema.endCol + 1

            ' The placeholder stays hidden until an add fills it, so the sheet looks unchanged
            ' while the dialog is open.
            wksSchema.Sheet.Range(xlMakeColumnRange(InsertColumn, 1, wksSchema.endRow)).EntireColumn.Hidden = True

            ' This header marks the column as the placeholder. DeleteTempColumn and LoadLstColumns
            ' both recognise it by this exact text.
            wksSchema.Range(xlMakeCellRange(1, InsertColumn)).Value = "adTempColumn"

            xlScreenRefresh(True, False, False)
        End If

        Dim i As Integer

        ' Keeps the combo box handlers quiet while saved values are copied into the controls.
        Initializing = True
        ' Saved defaults are 0 and 2 for the random range and 0 for decimals when no setting
        ' exists yet.
        txtRndFrom.Text = CStr(xlaGetSetting("Settings", "CalculatedColumnsRandFrom", 0, False))
        txtRndTo.Text = CStr(xlaGetSetting("Settings", "CalculatedColumnsRandTo", 2, False))

        txtDecimals.Text = CStr(xlaGetSetting("Settings", "CalculatedColumnsDecimals", 0, False))

        mru.Init(20)
        mru.Restore("AddCalculatedColumnsMRU")

        ' The combo box layout is a prompt at index 0, the recent entries next, and a reset
        ' command as the last item. cmbRecent_SelectedIndexChanged and cmdAdd_Click both rely on
        ' this layout.
        cmbRecent.Items.Clear()
        cmbRecent.Items.Add(aaMsg(3170, "Recent Formulas...", False))

        For i = 1 To mru.Count()
            cmbRecent.Items.Add(mru.Item(i))
        Next

        cmbRecent.Items.Add(aaMsg(3171, "Reset Recent Formula List", False))

        cmbRecent.SelectedIndex = 0
        chkSaveAsValues.Checked = xlaGetSettingChecked("Settings", "SaveCalculatedColumnsAsValues", True)
        chkNameBasedOnFormula.Checked = xlaGetSettingChecked("Settings", "CalculatedColumnsNameBasedOnFormula", True)

        ' Fills the money and date combo boxes from the schema, skipping the placeholder column.
        LoadLstColumns()

        ' Checking the Formula option fires radio_CheckedChanged, which sets which controls are
        ' enabled for formula mode.
        radioFormula.Checked = True

        Initializing = False
        Initialize = True
    End Function

    ''' <summary>
    ''' Saves the check boxes, the decimals, and the recent list, then removes the placeholder. This
    ''' runs on Cancel, Done and the window close box alike. The random range is saved in
    ''' cmdAdd_Click instead.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        xlaSaveSettingChecked("Settings", "SaveCalculatedColumnsAsValues", chkSaveAsValues.Checked)

        xlaSaveSettingChecked("Settings", "CalculatedColumnsNameBasedOnFormula", chkNameBasedOnFormula.Checked)
        xlaSaveSetting("Settings", "CalculatedColumnsDecimals", txtDecimals.Text)

        mru.Save("AddCalculatedColumnsMRU")

        DeleteTempColumn()

        adFormDispose(Me, True)
    End Sub

    ''' <summary>
    ''' Deletes the placeholder column only if row 1 of InsertColumn still reads adTempColumn. After
    ''' a successful add, that cell holds the new column's name, so the finished column survives the
    ''' close. Errors are ignored so that closing always completes.
    ''' </summary>
    Private Sub DeleteTempColumn()
        On Error Resume Next

        If wksSchema.Range(xlMakeCellRange(1, InsertColumn)).Value = "adTempColumn" Then
            ExcelApp.Columns(xlMakeEntireColumnRange(InsertColumn)).Select()

            ' Selects the whole column and deletes it with the cells shifting left, which returns
            ' the sheet to its width before the form opened.
            ExcelApp.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

    ''' <summary>
    ''' Records a Close button click in the macro script before closing. cmdAdd_Click calls this, so
    ''' a recorded script shows Add followed by Close.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDone.Click
        EmitCloseScript()

        cmdClose_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The recorded Done (the macro object's FormClose): closes without recording.
    ''' </summary>
    Public Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Sets OK as the dialog result, separate from Cancel, and closes, which runs the
        ' FormClosing cleanup.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking the formula box opens the builder, but only in formula mode.
    ''' </summary>
    Private Sub txtCriteria_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtCriteria.DoubleClick
        If radioFormula.Checked Then
            cmdFormula_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Opens the formula builder seeded with the current formula and copies its result back.
    ''' gMacroRecord is cleared while the builder runs and restored to its earlier value on every
    ''' path out.
    ''' </summary>
    Private Sub cmdFormula_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFormula.Click
        Dim currentMacroRecordSetting As Boolean

        currentMacroRecordSetting = gMacroRecord
        gMacroRecord = False

        p_frmCriteria = New frmBuildCriteria
        Call PositionForm(p_frmCriteria, 0)

        ' eFormula makes the builder produce a value expression rather than a true/false
        ' condition.
        p_frmCriteria.CriteriaType = frmBuildCriteria.EFormulaType.eFormula
        p_frmCriteria.Text = aaMsg(1769, "Calculated Column Formula", False)

        If p_frmCriteria.Initialize(wksSchema) Then
            ' When the box still shows the prompt text, the builder opens empty. Otherwise the
            ' current text is loaded into it and fully selected.
            If txtCriteria.Text = aaMsg(3174, "Click on the formula button to create your formula.", False) Then
            Else
                p_frmCriteria.txtExpr.Text = txtCriteria.Text
                p_frmCriteria.txtExpr.SelectionStart = 0
                p_frmCriteria.txtExpr.SelectionLength = VB.Len(txtCriteria.Text)
            End If

            ' This form is hidden while the modal builder is shown and reappears once the builder
            ' closes.
            Hide()
            p_frmCriteria.ShowDialog()
            Show()

            On Error Resume Next

            Me.Select()

            ' An empty gBuilderExpression leaves the formula and the name untouched.
            If gBuilderExpression <> "" Then
                txtCriteria.Text = gBuilderExpression

                If chkNameBasedOnFormula.Checked Then
                    ' Example: a builder result of "Price * Qty" becomes the column name
                    ' "Price*Qty". The name is cut to 32 characters and then has its spaces
                    ' removed.
                    txtColumnName.Text = AllTrim(VB.Mid(gBuilderExpression, 1, maxUndoCols))
                    txtColumnName.Text = Replace(txtColumnName.Text, " ", "")  ' get rid of spaces to make the column name a valid VBA identifier
                End If
            End If
        Else
            ' If the builder cannot initialise, it is closed and the formula is left as it was.
            p_frmCriteria.Close()
        End If

        gMacroRecord = currentMacroRecordSetting
    End Sub

    ''' <summary>
    ''' Same flow as cmdFormula_Click, but the builder runs in eCriteria mode to produce the IF
    ''' condition for txtIf. It too can rename the column from the result.
    ''' </summary>
    Private Sub cmdIf_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdIf.Click
        Dim lastMacroRecord As Boolean

        lastMacroRecord = gMacroRecord
        gMacroRecord = False

        p_frmCriteriaIf = New frmBuildCriteria
        Call PositionForm(p_frmCriteriaIf, 0)

        ' eCriteria asks the builder for a condition rather than a value formula.
        p_frmCriteriaIf.CriteriaType = frmBuildCriteria.EFormulaType.eCriteria
        p_frmCriteriaIf.Text = aaMsg(3183, "Conditional Value Criteria", False)

        If p_frmCriteriaIf.Initialize(wksSchema) Then
            If txtIf.Text = aaMsg(3174, "Click on the formula button to create your formula.", False) Then
            Else
                p_frmCriteriaIf.txtExpr.Text = txtIf.Text
                p_frmCriteriaIf.txtExpr.SelectionStart = 0
                p_frmCriteriaIf.txtExpr.SelectionLength = VB.Len(txtIf.Text)
            End If

            Hide()
            p_frmCriteriaIf.ShowDialog()
            Show()

            On Error Resume Next

            Me.Select()

            If gBuilderExpression <> "" Then
                If chkNameBasedOnFormula.Checked Then
                    txtColumnName.Text = AllTrim(VB.Mid(gBuilderExpression, 1, maxUndoCols))
                    txtColumnName.Text = Replace(txtColumnName.Text, " ", "")  ' get rid of spaces to make the column name a valid VBA identifier
                End If

                txtIf.Text = gBuilderExpression
            End If
        Else
            p_frmCriteriaIf.Close()
        End If

        gMacroRecord = lastMacroRecord
    End Sub

    Private Sub txtIf_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtIf.DoubleClick
        If radioConditionalValue.Checked Then
            cmdIf_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Builds the value used when the condition holds, in eFormula mode. Unlike the condition and
    ''' formula builders, it never changes the column name.
    ''' </summary>
    Private Sub cmdTrue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTrue.Click
        Dim lastMacroRecord As Boolean

        lastMacroRecord = gMacroRecord
        gMacroRecord = False

        p_frmCriteriaIfTrue = New frmBuildCriteria
        Call PositionForm(p_frmCriteriaIfTrue, 0)

        p_frmCriteriaIfTrue.CriteriaType = frmBuildCriteria.EFormulaType.eFormula
        p_frmCriteriaIfTrue.Text = aaMsg(3184, "Formula If Condition Is True", False)

        If p_frmCriteriaIfTrue.Initialize(wksSchema) Then
            If txtIfTrue.Text = aaMsg(3174, "Click on the formula button to create your formula.", False) Then
            Else
                p_frmCriteriaIfTrue.txtExpr.Text = txtIfTrue.Text
                p_frmCriteriaIfTrue.txtExpr.SelectionStart = 0
                p_frmCriteriaIfTrue.txtExpr.SelectionLength = VB.Len(txtIfTrue.Text)
            End If

            Hide()
            p_frmCriteriaIfTrue.ShowDialog()
            Show()

            On Error Resume Next

            Me.Select()

            If gBuilderExpression <> "" Then
                txtIfTrue.Text = gBuilderExpression
            End If
        Else
            p_frmCriteriaIfTrue.Close()
        End If

        gMacroRecord = lastMacroRecord
    End Sub

    Private Sub txtIfTrue_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtIfTrue.DoubleClick
        If radioConditionalValue.Checked Then
            cmdTrue_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Builds the value used when the condition fails, and stores it in txtIfFalse. The column name
    ''' is left alone.
    ''' </summary>
    Private Sub cmdFalse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFalse.Click
        Dim lastMacroRecord As Boolean

        lastMacroRecord = gMacroRecord
        gMacroRecord = False

        p_frmCriteriaIfFalse = New frmBuildCriteria
        Call PositionForm(p_frmCriteriaIfFalse, 0)

        p_frmCriteriaIfFalse.CriteriaType = frmBuildCriteria.EFormulaType.eFormula
        p_frmCriteriaIfFalse.Text = aaMsg(3184, "Formula If Condition Is True", False)

        If p_frmCriteriaIfFalse.Initialize(wksSchema) Then
            If txtIfFalse.Text = aaMsg(3174, "Click on the formula button to create your formula.", False) Then
            Else
                p_frmCriteriaIfFalse.txtExpr.Text = txtIfFalse.Text
                p_frmCriteriaIfFalse.txtExpr.SelectionStart = 0
                p_frmCriteriaIfFalse.txtExpr.SelectionLength = VB.Len(txtIfFalse.Text)
            End If

            Hide()
            p_frmCriteriaIfFalse.ShowDialog()
            Show()

            On Error Resume Next

            Me.Select()

            If gBuilderExpression <> "" Then
                txtIfFalse.Text = gBuilderExpression
            End If
        Else
            p_frmCriteriaIfFalse.Close()
        End If

        gMacroRecord = lastMacroRecord
    End Sub

    Private Sub txtIfFalse_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtIfFalse.DoubleClick
        If radioConditionalValue.Checked Then
            cmdFalse_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Runs for both the option being cleared and the one being checked. Because it reads only the
    ''' checked state, the final control state depends only on the option now selected. Every
    ''' mode-specific control is disabled first, and then only the selected mode's controls are
    ''' turned back on.
    ''' </summary>
    Private Sub radio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radioRowNumber.CheckedChanged, radioCumulativeValue.CheckedChanged, radioDaysDifference.CheckedChanged, radioRandomNumber.CheckedChanged, radioConditionalValue.CheckedChanged, radioFormula.CheckedChanged

        cmbAccColumn.Enabled = False
        cmbAgeDate1.Enabled = False
        cmbAgeDate2.Enabled = False
        cmdFormula.Enabled = False
        txtCriteria.Enabled = False
        chkSaveAsValues.Enabled = False
        cmbRecent.Enabled = False

        cmdIf.Enabled = False
        cmdTrue.Enabled = False
        cmdFalse.Enabled = False
        txtIf.Enabled = False
        txtIfTrue.Enabled = False
        txtIfFalse.Enabled = False

        If radioFormula.Checked Then
            cmdFormula.Enabled = True
            chkSaveAsValues.Enabled = True
            txtCriteria.Enabled = True
            cmbRecent.Enabled = True
        ElseIf radioConditionalValue.Checked Then
            cmdIf.Enabled = True
            cmdTrue.Enabled = True
            cmdFalse.Enabled = True

            chkSaveAsValues.Enabled = True

            txtIf.Enabled = True
            txtIfTrue.Enabled = True
            txtIfFalse.Enabled = True
        ElseIf radioRowNumber.Checked Then
            ' In the fixed modes, txtCriteria gets a readable pseudo-formula such as Row() or
            ' Cumulative(Amount). It is used for the header comment and the recent list, not as
            ' the worksheet formula.
            If chkNameBasedOnFormula.Checked Then
                txtColumnName.Text = aaMsg(2862, "Row #", False)
            End If
            txtCriteria.Text = "Row()"
        ElseIf radioRandomNumber.Checked Then
            If chkNameBasedOnFormula.Checked Then
                txtColumnName.Text = aaMsg(2863, "Random #", False)
            End If
            txtCriteria.Text = "Rand()"
        ElseIf radioCumulativeValue.Checked Then
            If chkNameBasedOnFormula.Checked Then
                txtColumnName.Text = aaMsg(2864, "CumulativeOf", False) & cmbAccColumn.Text
            End If
            txtCriteria.Text = "Cumulative(" & cmbAccColumn.Text & ")"
            cmbAccColumn.Enabled = True
        ElseIf radioDaysDifference.Checked Then
            ' Days difference needs at least one date column. With none, only a message is shown
            ' and the mode's controls stay disabled.
            If cmbAgeDate1.Items().Count = 0 Then
                jwMsgBox(aaMsg(3185, "There are no date columns in the current worksheet", False), True)
            Else
                If chkNameBasedOnFormula.Checked Then
                    txtColumnName.Text = aaMsg(3186, "DaysDifference", False)
                End If
                ' Example: date columns Start and End give the text "adDaysDif(Start, End)".
                txtCriteria.Text = "adDaysDif(" & cmbAgeDate1.Text & ", " & cmbAgeDate2.Text & ")"
                cmbAgeDate1.Enabled = True
                cmbAgeDate2.Enabled = True
                chkSaveAsValues.Enabled = True
            End If
        End If

        ' EnableControls runs last, so its settings for the formula button and the money combo box
        ' replace whatever the branches above set.
        EnableControls()
    End Sub

    Private Sub EnableControls()
        cmdFormula.Enabled = (radioFormula.Checked = True)

        cmbAccColumn.Enabled = (radioCumulativeValue.Checked = True)
    End Sub

    ''' <summary>
    ''' Rebuilds the days-difference pseudo-formula when the first date column changes. Nothing is
    ''' rewritten during initialisation, and the criteria is left alone while gLoadingSettings is
    ''' set.
    ''' </summary>
    Private Sub cmbAgeDate1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAgeDate1.SelectedIndexChanged
        If Initializing Then
            Exit Sub
        End If

        If chkNameBasedOnFormula.Checked Then
            txtColumnName.Text = aaMsg(3172, "DaysDifference", False)
        End If

        If Not gLoadingSettings Then
            txtCriteria.Text = "adDaysDif(" & cmbAgeDate1.Text & ", " & cmbAgeDate2.Text & ")"
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the first date handler, used when the second date column changes.
    ''' </summary>
    Private Sub cmbAgeDate2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAgeDate2.SelectedIndexChanged
        If Initializing Then
            Exit Sub
        End If

        If chkNameBasedOnFormula.Checked Then
            txtColumnName.Text = aaMsg(3172, "Days Difference", False)
        End If

        If Not gLoadingSettings Then
            txtCriteria.Text = "adDaysDif(" & cmbAgeDate1.Text & ", " & cmbAgeDate2.Text & ")"
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the prompt and is ignored. The last item asks to clear the recent list, and any
    ''' item in between reloads a saved name and formula.
    ''' </summary>
    Private Sub cmbRecent_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbRecent.SelectedIndexChanged
        Dim recentName As String = "", recentCriteria As String = ""

        If Initializing Or cmbRecent.SelectedIndex <= 0 Then
            Exit Sub
        End If

        ' Clearing empties the MRU store and rebuilds the combo box with only the prompt and the
        ' reset item. Answering No leaves everything as it was.
        If cmbRecent.SelectedIndex = cmbRecent.Items().Count - 1 Then
            If VB.MsgBox(aaMsg(3173, "Are you sure that you would like to remove all recent items from the list?", False), MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, aaMsg(1824, "Confirm", False)) = MsgBoxResult.Yes Then
                mru.Reset()
                cmbRecent.Items.Clear()
                cmbRecent.Items.Add(aaMsg(3170, "Recent Formulas...", False))
                cmbRecent.Items.Add(aaMsg(3171, "Reset Recent Formula List", False))
                cmbRecent.SelectedIndex = 0
            End If
        Else
            ' A recent entry is applied only in formula mode. It was stored as name=criteria by
            ' cmdAdd_Click and is split at "=" here.
            If radioFormula.Checked Then
                SplitNVP(cmbRecent.Text, "=", recentName, recentCriteria)

                txtColumnName.Text = AllTrim(recentName)
                txtCriteria.Text = recentCriteria
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the cumulative column name and the Cumulative(...) text in step with the chosen money
    ''' column.
    ''' </summary>
    Private Sub cmbAccColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbAccColumn.SelectedIndexChanged
        If Initializing Then
            Exit Sub
        End If

        If chkNameBasedOnFormula.Checked Then
            txtColumnName.Text = aaMsg(2864, "CumulativeOf", False) & cmbAccColumn.Text
        End If

        If Not gLoadingSettings Then
            txtCriteria.Text = "Cumulative(" & cmbAccColumn.Text & ")"
        End If
    End Sub

    ''' <summary>
    ''' Checks the inputs, builds the column's values in an array, and writes them to a new column
    ''' at nCols + 1. It then moves that column onto the placeholder at InsertColumn, formats it,
    ''' records the add, and closes the form. Each failure before the insert leaves the sheet
    ''' unchanged.
    ''' </summary>
    Public Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        ' This one has to add the column, generate the formula and insert it in all rows of 
        ' the new column.  
        Dim outColumn As Integer, outVals As Array
        Dim outCriteria As String, newCol As String
        Dim i As Integer
        Dim outFormat As String, nDecimals As Integer
        Dim s As String
        Dim arrayCriteria As String

        Dim o As Integer, col As String, iCol As Integer, val As Object, r As Integer
        Dim iRow As Long, x As Long

        Dim WhatIf As String, WhatIfTrue As String, WhatIfFalse As String
        Dim criteria As String
        Dim outRange As Excel.Range

        If Not wksSchema.IsSheetOpen() Then
            jwMsgBox(aaMsg(2948, "A required worksheet has been closed", False), True)
            Exit Sub
        End If

        ' The new column is built just past the last data column and moved to InsertColumn near
        ' the end.
        outColumn = wksSchema.nCols + 1

        newCol = AllTrim(txtColumnName.Text)

        If newCol = "" Then
            jwMsgBox(aaMsg(1760, "No column name specified", False), True)
            Exit Sub
        End If

        ' prevent a calculated column that has the same name as an existing field name
        arrayCriteria = ""
        ' Makes the name unique by adding a counter. Example: if "Total" exists, "Total2" is tried
        ' next, then "Total3", until no column by that name is found.
        i = 1
        Do
            If i = 1 Then
                arrayCriteria = newCol
            Else
                arrayCriteria = newCol & CStr(i)
            End If

            If wksSchema.ColumnNumber(arrayCriteria, True) > 0 Then
                i = i + 1
            Else
                Exit Do
            End If
        Loop

        newCol = arrayCriteria

        ' check that all of the fields have been filled out
        If radioFormula.Checked And txtCriteria.Text = aaMsg(3174, "Click on the formula button to create your formula.", False) Then
            jwMsgBox(aaMsg(1761, "You have not entered a formula.", False), True)
            Exit Sub
        ElseIf radioFormula.Checked And txtCriteria.Text = "" Then
            jwMsgBox(aaMsg(1762, "You didn't specify any criteria", False), True)
            Exit Sub
        ElseIf radioConditionalValue.Checked And txtIf.Text = "" Then
            jwMsgBox(aaMsg(3175, "You didn't specify a condition", False), True)
            Exit Sub
        ElseIf radioConditionalValue.Checked And txtIfTrue.Text = "" Then
            jwMsgBox(aaMsg(3176, "You didn't specify a value for if the condition is true", False), True)
            Exit Sub
        ElseIf radioConditionalValue.Checked And txtIfFalse.Text = "" Then
            jwMsgBox(aaMsg(3177, "You didn't specify a value for if the condition is false", False), True)
            Exit Sub
        End If

        ' The IF text is built only for display, the header comment and the recent list. The
        ' worksheet formula is built further down from the translated parts.
        If radioConditionalValue.Checked Then
            txtCriteria.Text = "IF(" & AllTrim(txtIf.Text) & "," & AllTrim(txtIfTrue.Text) & "," & AllTrim(txtIfFalse.Text) & ")"
        End If

        If txtDecimals.Text = "" Then
            jwMsgBox(aaMsg(3178, "You didn't specify a value for the number of decimals", False), True)
            Exit Sub
        End If

        ' From here conversion errors do not stop the method. A non-numeric decimals entry
        ' therefore does not raise an error, and only a negative count is rejected.
        On Error Resume Next

        nDecimals = CInt(jwVal(txtDecimals.Text))

        If nDecimals < 0 Then
            jwMsgBox(aaMsg(3179, "Invalid number of decimals specified", False), True)
            Exit Sub
        End If

        If radioRandomNumber.Checked Then
            On Error Resume Next

            ' A range where To is not above From is rejected before anything is written. A valid
            ' range is saved as the next default.
            rndFrom = CLng(txtRndFrom.Text)
            rndTo = CLng(txtRndTo.Text)

            If rndTo <= rndFrom Then
                jwMsgBox(aaMsg(3180, "Invalid Random # range. To # must be > From #", False), True)
                Exit Sub
            End If

            xlaSaveSetting("Settings", "CalculatedColumnsRandFrom", rndFrom)
            xlaSaveSetting("Settings", "CalculatedColumnsRandTo", rndTo)

        End If

        If radioCumulativeValue.Checked And cmbAccColumn.Text = "" Then
            jwMsgBox(aaMsg(2861, "You have not selected a cumulative field.", False), True)
            Exit Sub
        End If

        If radioDaysDifference.Checked And (cmbAgeDate1.Text = "" Or cmbAgeDate2.Text = "") Then
            jwMsgBox(aaMsg(3181, "You have not selected all of the required date columns.", False), True)
            Exit Sub
        ElseIf radioDaysDifference.Checked And cmbAgeDate1.Text = cmbAgeDate2.Text Then
            jwMsgBox(aaMsg(3182, "You have not selected separate date columns.", False), True)
            Exit Sub
        End If

        ' Initialize the array
        outVals = xlCreateRangeArray(wksSchema.endRow, 1)

        ' Fill column header into row 1
        outVals(1, 1) = newCol

        UpdateStatus(aaMsg(1763, "Adding column.", False), aaMsg(1764, "Please wait...", False), -1)
        xlHourglass(True, Me)
        ' Disable screen refresh and turn the cursor to an hourglass
        xlScreenRefresh(False, True, False)

        ' This insert can fail when the sheet has no room left. In that case, screen updating, the
        ' status line and the cursor are restored before the method exits.
        If Not xlInsertColumn(wksSchema.Sheet, outColumn, 1, wksSchema.endRow, Nothing, "") Then
            ' Something went wrong trying to insert the column
            xlScreenRefresh(True, False, False)
            StatusDone()
            xlHourglass(False, Me)
            jwMsgBox(aaMsg(1765, "Error inserting column. (Worksheet cannot exceed 255 columns)", False), True)
            Exit Sub
        End If

        ' In the fixed modes, txtCriteria is set again here so the header comment matches the
        ' mode, even if the text box was edited.
        If radioFormula.Checked Or radioDaysDifference.Checked Or radioConditionalValue.Checked Then
            ' Formatting will be made later when the real formula is known
        ElseIf radioRowNumber.Checked Then
            txtCriteria.Text = "Row()"
        ElseIf radioRandomNumber.Checked Then
            txtCriteria.Text = "Rand()"
        ElseIf radioCumulativeValue.Checked Then
            txtCriteria.Text = "Cumulative(" & cmbAccColumn.Text & ")"
        End If

        Dim fullCriteria As String

        ' The header cell gets a comment naming the calculation and its formula. Line breaks in
        ' the formula become spaces, and the text ends with "//".
        fullCriteria = THISAPP & aaMsg(1766, " Calculated Column", False) & vbLf
        fullCriteria = fullCriteria & aaMsg(1767, "Formula ", False) & Replace(txtCriteria.Text, vbCrLf, " ") & vbLf
        fullCriteria = fullCriteria & "//"

        xlAddComment(wksSchema.Sheet, xlMakeCellRange(1, outColumn), fullCriteria, True)

        ' Now we need to know the new column name and type so refresh the schema
        On Error Resume Next

        ' Reloads the schema so the lookups below see the sheet after the insert.
        wksSchema.Init("", "", False, False, True)

        UpdateStatus(aaMsg(1763, "Adding column.", False), aaMsg(1764, "Please wait...", False), -1)

        ' Get the values for the column
        If radioCumulativeValue.Checked Then
            ' Takes the column name from the pseudo-formula. For "Cumulative(Amount)", the text
            ' after "(" is trimmed and passed through Chop, and the result is looked up as a
            ' column.
            o = InStr(1, txtCriteria.Text, "(", VB.CompareMethod.Text)

            col = Chop(AllTrim(VB.Mid(txtCriteria.Text, o + 1)))

            iCol = wksSchema.ColumnNumber(col, True)

            val = wksSchema.ColumnValues(iCol, 0, 0)

            ' Running total. Example: source values 5, 3 and 2 in rows 2 to 4 give 5, 8 and 10.
            For r = 2 To wksSchema.endRow Step 1
                If r = 2 Then
                    outVals(r, 1) = val(r, 1)
                Else
                    outVals(r, 1) = outVals(r - 1, 1) + val(r, 1)
                End If
            Next r

            wksSchema.SetColumnValues(outColumn, outVals, 0, 0)

            ExcelApp.Range(xlMakeColumnRange(outColumn, 1, wksSchema.endRow)).NumberFormat = xlLocaleFormat("#,##0.00")

        ElseIf radioRowNumber.Checked Then
            ' Write the row # incrementing column
            For iRow = 2 To wksSchema.endRow Step 1
                ' Each cell holds its own sheet row number, so the first data row shows 2.
                outVals(iRow, 1) = iRow
            Next

            wksSchema.SetColumnValues(outColumn, outVals, 0, 0)
            ' Set a format that rounds to 0 decimals
            ExcelApp.Range(xlMakeColumnRange(outColumn, 1, wksSchema.endRow)).NumberFormat = xlLocaleFormat("#,##0")

        ElseIf radioRandomNumber.Checked Then
            For x = 2 To wksSchema.endRow Step 1
                ' Scales Rnd into the From..To range and rounds with CLng. Example: with From 0
                ' and To 2, Rnd 0.7 gives 1.4, which rounds to 1. Results run from From to To
                ' inclusive.
                outVals(x, 1) = CLng(Rnd() * (rndTo - rndFrom) + rndFrom)
            Next x

            wksSchema.SetColumnValues(outColumn, outVals, 0, 0)
            ' Set a format that rounds to 0 decimals
            ExcelApp.Range(xlMakeColumnRange(outColumn, 1, wksSchema.endRow)).NumberFormat = xlLocaleFormat("#,##0")

        Else
            If radioConditionalValue.Checked Then
                ' Each part of the IF is translated separately into worksheet syntax, and the
                ' three are then joined by xlIFExpression. All three calls add to the same
                ' RequiredFields list.
                WhatIf = xlTranslateCriteria(AllTrim(txtIf.Text), wksSchema, nRequiredFields, RequiredFields, False)
                WhatIfTrue = xlTranslateCriteria(AllTrim(txtIfTrue.Text), wksSchema, nRequiredFields, RequiredFields, False)
                WhatIfFalse = xlTranslateCriteria(AllTrim(txtIfFalse.Text), wksSchema, nRequiredFields, RequiredFields, False)

                criteria = xlIFExpression(WhatIf, WhatIfTrue, WhatIfFalse)
            Else
                criteria = xlTranslateCriteria(txtCriteria.Text, wksSchema, nRequiredFields, RequiredFields, False)
            End If

            ' Only row 2 gets the formula. It is copied down below so Excel can adjust relative
            ' references for each row.
            outVals(2, 1) = "=" & criteria

            On Error Resume Next

            DebugPrint("Add Calculated Column Formula: " & criteria)
            outRange = ExcelApp.Range(xlMakeColumnRange(outColumn, 1, wksSchema.endRow))

            DebugPrint("Got outRange(" & xlMakeColumnRange(outColumn, 1, wksSchema.endRow) & ")")
            ' Writes the header, the row-2 formula and empty cells below in one assignment.
            ' Because of On Error Resume Next, a formula Excel rejects shows up only in
            ' Err.Number.
            outRange.Value2 = outVals

            DebugPrint("outRange.Value Set")

            ' A rejected formula deletes the written range, restores the UI and reports Excel's
            ' error text. The column inserted earlier is not used after this.
            If Err.Number Then
                ''This happens often and means that the formula select
                ''has a glitch 
                s = Err.Description
                DebugPrint("Error adding formula: " & s)
                outRange.Delete()
                xlScreenRefresh(True, False, False)
                StatusDone()
                xlHourglass(False, Me)
                jwMsgBox(aaMsg(2267, "There is something wrong with your formula.", False) & vbLf & vbLf & s, True)
                Exit Sub
            End If

            UpdateStatus("", "", -1)

            ' Copies row 2 and pastes it over rows 3 to endRow. Each step's error is only reported
            ' and cleared, so a failed step does not stop the rest.
            ExcelApp.Range(xlMakeCellRange(2, outColumn)).Select()

            If Err.Number Then
                MsgBoxDebugPrint("Warning: Range(" & xlMakeCellRange(2, outColumn) & ").Select: " & Err.Description, MsgBoxStyle.Exclamation, Nothing)
            End If
            Err.Clear()

            ' Setting CutCopyMode to 0 clears any pending copy before row 2 is copied.
            ExcelApp.CutCopyMode = 0

            ExcelApp.Selection.Copy()

            If Err.Number Then
                MsgBoxDebugPrint("Warning: Selection.Copy: " & Err.Description, MsgBoxStyle.Exclamation, Nothing)
            End If
            Err.Clear()

            UpdateStatus("", "", -1)

            ExcelApp.Range(xlMakeColumnRange(outColumn, 3, wksSchema.endRow)).Select()

            If Err.Number Then
                MsgBoxDebugPrint("Warning: Range(" & xlMakeColumnRange(outColumn, 3, wksSchema.endRow) & ").Select: " & Err.Description, MsgBoxStyle.Exclamation, Nothing)
            End If
            Err.Clear()

            ExcelApp.ActiveSheet.Paste()

            If Err.Number Then
                MsgBoxDebugPrint("Warning: Paste: " & Err.Description, MsgBoxStyle.Exclamation, Nothing)
            End If
            Err.Clear()

            UpdateStatus("", "", -1)

            If chkSaveAsValues.Checked Then
                Dim saveRange As String
                Dim saveCRange As Microsoft.Office.Interop.Excel.Range

                saveRange = xlMakeColumnRange(outColumn, 2, wksSchema.endRow)

                saveCRange = ExcelApp.Range(saveRange)

                Err.Clear()

                ' Assigning a range's Value2 to itself replaces every formula in rows 2 to endRow
                ' with its current result.
                saveCRange.Value2 = saveCRange.Value2

                If Err.Number Then
                    MsgBoxDebugPrint("Warning: Save As Values: " & Err.Description, MsgBoxStyle.Exclamation, Nothing)
                End If
                Err.Clear()

            End If

            UpdateStatus("", "", -1)

            ' Read the new column
            On Error Resume Next

            ' Reads the finished column back into outVals. Only formula modes reach this line.
            outVals = ExcelApp.Range(xlMakeColumnRange(outColumn, 1, wksSchema.endRow)).Value

            ' Checks indexes 1 to Count-2, which are the recent entries between the prompt and the
            ' reset item. An existing identical name=criteria entry is removed so that re-adding
            ' it moves it to the top rather than duplicating it.
            For iCol = 2 To cmbRecent.Items.Count() - 1
                If cmbRecent.Items().Item(iCol - 1).ToString() = newCol & "=" & txtCriteria.Text Then
                    cmbRecent.Items().RemoveAt(iCol - 1)
                    Exit For
                End If
            Next

            ' The newest entry goes to index 1, just under the prompt. The combo box is reset to
            ' the prompt and the entry is added to the MRU store.
            cmbRecent.Items().Insert(1, newCol & "=" & txtCriteria.Text)
            cmbRecent.SelectedIndex = 0

            mru.Add(newCol & "=" & txtCriteria.Text)
        End If

        On Error Resume Next

        ' Move the column where it should be.
        ExcelApp.Columns(xlMakeEntireColumnRange(outColumn)).Select()

        ' The cut overwrites the hidden placeholder with the new column, so its header stops being
        ' adTempColumn. The emptied column at outColumn is then deleted with a left shift, and the
        ' result is unhidden and autofitted.
        ExcelApp.Selection.Cut(Destination:=ExcelApp.Columns(xlMakeEntireColumnRange((InsertColumn))))

        ExcelApp.Columns(xlMakeEntireColumnRange(outColumn)).Select()

        ExcelApp.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        ExcelApp.Range(xlMakeEntireColumnRange(InsertColumn)).EntireColumn().Hidden = False

        ExcelApp.Range(xlMakeEntireColumnRange(InsertColumn)).EntireColumn().AutoFit()

        ' Example: 2 decimals gives "#,##0" followed by ".00". At most nine zeros are added,
        ' because that is the length of the source string.
        outFormat = xlLocaleFormat("#,##0")

        If nDecimals > 0 Then
            outFormat = outFormat & "." & VB.Mid("000000000", 1, nDecimals)
        End If

        ' This number format applies to the data rows of every mode and replaces the formats set
        ' earlier for the fixed modes.
        ExcelApp.Range(xlMakeColumnRange(InsertColumn, 2, wksSchema.endRow)).NumberFormat = outFormat

        ExcelApp.Range(xlMakeCellRange(2, InsertColumn)).Select()

        ' Reloads the schema after the move so the column lists and script emission see the final
        ' layout.
        wksSchema.Init("", "", False, False, True)

        ' Formula mode saves the formula, name and criteria. The other modes save only a flag of
        ' 0.
        If radioFormula.Checked Then
            xlaSaveSetting("Settings", "CalculatedColumnFormula", 1)
            xlaSaveSetting("Settings", "CalculatedColumnName", txtColumnName.Text)
            xlaSaveSetting("Settings", "CalculatedColumnCriteria", txtCriteria.Text)

        Else
            xlaSaveSetting("Settings", "CalculatedColumnFormula", 0)

        End If

        ' Records the add before the column combo boxes are reloaded, using the RequiredFields
        ' list built during translation.
        EmitAddScript()

        ' LoadLstColumns also sets Initializing itself; here the reload picks up the new column
        ' without firing the selection handlers.
        Initializing = True
        LoadLstColumns()
        Initializing = False

        xlScreenRefresh(True, False, False)

        StatusDone()

        xlHourglass(False, Me)

        ' Closes the form after a single add, and the Close is recorded in the script too.
        cmdDone_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Rebuilds the combo boxes from the current schema, skipping the placeholder. Money columns go
    ''' to the cumulative list, and date columns go to both date lists. The earlier selections are
    ''' then restored by index.
    ''' </summary>
    Private Sub LoadLstColumns()
        'If the schema has been changed refresh the listbox.
        Dim oldCum As Integer
        Dim oldAge1 As Integer
        Dim oldAge2 As Integer
        Dim iCol As Integer

        Initializing = True

        'Record the current listboxes indexes
        oldCum = cmbAccColumn.SelectedIndex
        oldAge1 = cmbAgeDate1.SelectedIndex
        oldAge2 = cmbAgeDate2.SelectedIndex

        'Add each column to the list box, if the column is a Year or Age Date
        'also add it to that list.
        cmbAccColumn.Items().Clear()

        On Error Resume Next

        ' Errors are ignored here, so an index that is out of range for a shorter list leaves that
        ' combo box without a selection instead of failing.
        For iCol = 1 To wksSchema.nDataCols()
            If wksSchema.ColumnName(iCol, False) <> "adTempColumn" Then
                If wksSchema.iColTypes(iCol) = modSchema.eColType.eColTypeMoney Then
                    cmbAccColumn.Items().Add(wksSchema.ColumnName(iCol, False))
                ElseIf wksSchema.iColTypes(iCol) = modSchema.eColType.eColTypeDate Then
                    cmbAgeDate1.Items().Add(wksSchema.ColumnName(iCol, False))
                    cmbAgeDate2.Items().Add(wksSchema.ColumnName(iCol, False))
                End If
            End If
        Next
        'Attempt to restore the indexes
        If oldCum > -1 Then
            cmbAccColumn.SelectedIndex = oldCum
        Else
            cmbAccColumn.SelectedIndex = 0
        End If
        ' With no earlier selection, the first date list defaults to index 0 and the second to
        ' index 1, so the two date columns start out different.
        If oldAge1 > -1 Then
            cmbAgeDate1.SelectedIndex = oldAge1
        Else
            cmbAgeDate1.SelectedIndex = 0
        End If
        If oldAge2 > -1 Then
            cmbAgeDate2.SelectedIndex = oldAge2
        Else
            cmbAgeDate2.SelectedIndex = 1
        End If

        'Turn off the on error statement
        On Error GoTo 0
        Initializing = False
    End Sub

    ''' <summary>
    ''' Writes the add to the macro script in a fixed order: init, required fields, form load,
    ''' control values, the Add click, then finit. gMacroRecord is set for the emission and cleared
    ''' before finit.
    ''' </summary>
    Private Sub EmitAddScript()
        Dim controlList As String

        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)

        ' The two fixed names are always listed. Each mode then adds the controls that belong to
        ' the other modes, and this list is passed to ScriptEmitFormControls.
        controlList = "cmbRecent,lstColumns"

        If radioFormula.Checked Then
            controlList = controlList & ",txtIf,txtIfTrue,txtIfFalse,txtRndFrom,txtRndTo,cmbAgeDate1,cmbAgeDate2,cmbAccColumn"
        ElseIf radioConditionalValue.Checked Then
            controlList = controlList & ",txtCriteria,txtRndFrom,txtRndTo,cmbAgeDate1,cmbAgeDate2,cmbAccColumn"
        ElseIf radioRandomNumber.Checked Then
            controlList = controlList & ",txtCriteria,txtIf,txtIfTrue,txtIfFalse,cmbAgeDate1,cmbAgeDate2,cmbAccColumn"
        ElseIf radioDaysDifference.Checked Then
            controlList = controlList & ",txtCriteria,txtIf,txtIfTrue,txtIfFalse,txtRndFrom,txtRndTo,cmbAccColumn"
        ElseIf radioCumulativeValue.Checked Then
            controlList = controlList & ",txtCriteria,txtIf,txtIfTrue,txtIfFalse,txtRndFrom,txtRndTo,cmbAgeDate1,cmbAgeDate2"
        ElseIf radioRowNumber.Checked Then
            controlList = controlList & ",txtCriteria,txtIf,txtIfTrue,txtIfFalse,txtRndFrom,txtRndTo,cmbAgeDate1,cmbAgeDate2,cmbAccColumn"
        End If

        ScriptEmitRequiredFields(nRequiredFields, RequiredFields, 0, RequiredFields, wksSchema)

        ScriptEmitFormLoad("AddCalculatedColumns", "")

        ScriptEmitFormControls(Me, controlList, False)

        ScriptEmitButtonClick("Add")

        gMacroRecord = False

        ScriptEmitFinit("", False)
    End Sub

    Private Sub EmitCloseScript()
        ScriptEmitButtonClick("Close")
    End Sub

    ''' <summary>
    ''' Writes this form's settings to the given file under the SettingsType key.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

End Class
