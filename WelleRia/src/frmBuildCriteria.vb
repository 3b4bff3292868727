''' <summary>
''' Dialog that builds a criteria or formula expression in txtExpr from worksheet column names,
''' operator buttons, picked cell values and Excel function templates, and hands the result back
''' through globals. Initialize must run first: it fills the column list from the schema, loads the
''' functions file into xlFuncs, records where each category header sits in FunctionTypesIndex, and
''' then clears Initializing so list clicks start inserting text. Picking a category calls
''' LoadFunctions to list the templates under that header. Column, button, cell and function clicks
''' all go through Add2Expr, which inserts at the caret or over the selection and, for functions,
''' selects the first parameter placeholder. Every edit is re-translated into txtExcelExpr. Done
''' copies the text and the nomenclature choice to gBuilderExpression and
''' gBuilderUseTableNomenclature, while Cancel empties gBuilderExpression.
''' </summary>
Friend Class frmBuildCriteria
    Inherits System.Windows.Forms.Form
    '--------------------------------------------------------------------------------
    '	Component	: frmBuildCriteria
    '	Project 	: WelleRia
    '
    '	Description	: Allows user to select one of the excel functions and
    '                 paste it onto the criteria
    '--------------------------------------------------------------------------------

    Const SettingsType As String = "Formula" 'identifies saved settings

    'module level variables needed by this dialog and its callback functions
    Public bDone As Boolean 'flags calling procedure when user is ready to continue
    Public CriteriaType As Integer
    Public Enum EFormulaType
        eCriteria
        eFormula
    End Enum
    Dim Init As Boolean

    ''' <summary>
    ''' One element per line of the functions file: lines starting with "=" are function templates,
    ''' and any other line is a category header that owns the templates following it.
    ''' </summary>
    Public xlFuncs As Object 'array of function names and parameters
    Public nxlFuncs As Integer 'upper bound of the function array

    ''' <summary>
    ''' Values for the nExprType argument of Add2Expr: jwFUNCTION selects the template path that
    ''' highlights a placeholder, and any other value inserts plain text.
    ''' </summary>
    Private Const jwFUNCTION As Integer = 1
    Private Const jwSTRING As Integer = 0

    Private Sheet As Microsoft.Office.Interop.Excel.Worksheet

    ''' <summary>
    ''' True while the category combo is being filled, so SelectedIndexChanged does not load
    ''' functions for half-built data.
    ''' </summary>
    Private bLoadingFunctionTypes As Boolean
    ''' <summary>
    ''' 1-based map from combo position to xlFuncs: entry n holds the index of the first template
    ''' under the nth header, i.e. header index + 1. Headers at 0 and 5 give entries 1 and 6, and
    ''' element 0 is unused.
    ''' </summary>
    Private FunctionTypesIndex(256) As Object
    Private nFunctionTypesIndex As Integer
    ''' <summary>
    ''' Keeps the list click handlers from inserting text until Initialize has finished.
    ''' </summary>
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns the language-specific ExcelFunctions path, or "" when no such file exists.
    ''' </summary>
    Private Function GetExcelFunctionsFile() As String
        GetExcelFunctionsFile = FindLanguageFile("ExcelFunctions")
        If isFile(GetExcelFunctionsFile) Then Return GetExcelFunctionsFile
        Return ""
    End Function

    Public Function Initialize(ByVal wksSchema As clsWorksheetSchema) As Boolean

        ' Returns the default False when form setup fails or the schema has no data columns; in
        ' both cases nothing is loaded and Initializing stays True.
        If adFormInitialize(Me, True) = False Then Exit Function

        bDone = False
        Sheet = wksSchema.Sheet
        Dim k As Integer

        If wksSchema.nDataCols() > 0 Then
            lstColumns.Items.Clear()
            For k = 1 To wksSchema.nDataCols()
                ' The helper column is left out of the list so it cannot be inserted into an
                ' expression.
                If wksSchema.ColumnName(k, False) <> "adTempColumn" Then
                    lstColumns.Items.Add(wksSchema.ColumnName(k, False))
                End If
            Next
            lstColumns.SelectedIndex = 0

            cmbFunctionTypes.Items.Clear()
            lstFunctions.Items.Clear()

            xlFuncs = TextToArray(LoadTextFile(GetExcelFunctionsFile(), "", False))
            nxlFuncs = UBound(xlFuncs)
            k = 0
            nFunctionTypesIndex = 1
            bLoadingFunctionTypes = True
            ' Header lines become combo entries. k + 1 is stored so that LoadFunctions starts on
            ' the first template below the header, e.g. a header at index 0 gives
            ' FunctionTypesIndex(1) = 1.
            Do While k <= nxlFuncs
                Dim mstrFunc As String = CStr(xlFuncs(k))
                If Mid(mstrFunc, 1, 1) <> "=" Then
                    cmbFunctionTypes.Items.Add(mstrFunc)
                    FunctionTypesIndex(nFunctionTypesIndex) = k + 1
                    nFunctionTypesIndex = nFunctionTypesIndex + 1
                End If
                k = k + 1
            Loop
            bLoadingFunctionTypes = False
            ' The flag is cleared first, so this selection fires SelectedIndexChanged and the
            ' first category's functions are listed.
            cmbFunctionTypes.SelectedIndex = 0
            chkUseTableNomenclature.Checked = xlaGetSettingChecked("Settings", "UseTableNomenclatureInBuilder", False)
            ' The option is enabled only when the numeric value of xlVersion is at least 12.
            chkUseTableNomenclature.Enabled = jwVal(CStr(xlVersion)) >= 12
            Initializing = False
            Return True
        End If

    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        adFormDispose(Me, False)
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        bDone = True
        ' An empty expression tells the caller that nothing was built.
        gBuilderExpression = ""
        Me.Close()
    End Sub


    Private Sub cmdDone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDone.Click
        bDone = True
        gBuilderExpression = txtExpr.Text
        gBuilderUseTableNomenclature = chkUseTableNomenclature.Checked
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub


    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")

    End Sub

    Private Sub cmdExcelHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExcelHelp.Click
        AddinModule.ExcelApp.Help()

    End Sub

    Private Sub cmdClear_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClear.Click
        ' Confirmation is asked only when there is text to lose, and focus returns to the text box
        ' either way.
        If Len(txtExpr.Text) > 0 Then
            If MsgBox(aaMsg(1823, "Are you sure?", False), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, aaMsg(1824, "Confirm", False)) = MsgBoxResult.Yes Then
                txtExpr.Text = ""
            End If
        End If
        txtExpr.Select()
    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        ' An empty expression is not saved; a beep is the only feedback.
        If txtExpr.Text = "" Then
            Beep()
            Exit Sub
        End If
        SaveFileDialog1.Title = aaMsg(2975, "Save Formula", False)
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.Filter = aaMsg(2973, "Formula Save Files", False) & " (*.txt)|*.txt"
        If SaveFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Call SaveTextFile(SaveFileDialog1.FileName, txtExpr.Text, False, "", False, False)
        End If

    End Sub

    Private Sub cmdLoad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLoad.Click
        ' Reopens the file dialog until a file with content is loaded or the user cancels; a file
        ' that reads as empty is reported as not being a formula save file.
        Do
            OpenFileDialog1.Title = aaMsg(2972, "Select Formula Save File", False)
            OpenFileDialog1.ShowReadOnly = False
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.Filter = aaMsg(2973, "Formula Save Files", False) & " (*.txt)|*.txt"
            If OpenFileDialog1.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Dim mstrRestr As String = LoadTextFile(OpenFileDialog1.FileName, "", False)
            If mstrRestr <> "" Then
                txtExpr.Text = WSTrim(mstrRestr)
                Exit Do
            Else
                Call MsgBoxDebugPrint(aaMsg(2974, "The selected file is not a formula save file", False), MsgBoxStyle.Critical, Nothing)
            End If
        Loop
    End Sub

    Private Sub txtExpr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExpr.Click
        Call TestForFunctionParam(txtExpr.Text, txtExpr.SelectionStart)
    End Sub

    ''' <summary>
    ''' When the caret is inside parentheses, selects the argument around it, from just after the
    ''' nearest "(" or separator on the left to just before the next separator or ")" at the same
    ''' nesting. With "SUM(a,b)", "," as the separator and the caret after "a" (pos 5), Pos1 = 5 and
    ''' Pos2 = 5, so SelectionStart 4 and length 1 select "a".
    ''' </summary>
    Private Function TestForFunctionParam(ByVal txt As String, ByVal pos As Integer) As Boolean
        Dim Pos1, Pos2 As Integer

        TestForFunctionParam = False
        If LookLeft(txt, pos, "(") > 0 And LookRight(txt, pos, ")") > 0 Then
            Pos1 = LookLeft(txt, pos, "(" & localeListSeparator) + 1
            Pos2 = LookRight(txt, pos + 1, localeListSeparator & ")") - 1
            ' No closing delimiter means LookRight gave 0, so the selection runs to the end of the
            ' text.
            If Pos2 <= 0 Then Pos2 = Len(txt)
            txtExpr.SelectionStart = Pos1 - 1
            txtExpr.SelectionLength = Pos2 - Pos1 + 1
            TestForFunctionParam = True
        End If
    End Function

    ''' <summary>
    ''' Walks left from 1-based position pos, which is the character just before the caret, and
    ''' returns the first position whose character is in srch, or 0. A ")" right before the caret
    ''' returns 0 at once, so a caret just after a closed call is not treated as inside it. Nesting
    ''' is not tracked here.
    ''' </summary>
    Private Function LookLeft(ByVal txt As String, ByVal pos As Integer, ByVal srch As String) As Integer
        Dim ch As String
        Dim i As Integer

        LookLeft = 0
        i = pos
        If i > 0 Then
            ch = Mid(txt, i, 1)
            If ch = ")" Then Exit Function
        End If
        Do While i > 0
            ch = Mid(txt, i, 1)
            If InStr(1, srch, ch, CompareMethod.Text) Then
                LookLeft = i
                Exit Function
            End If
            i = i - 1
        Loop

    End Function

    ''' <summary>
    ''' Walks right from pos (0 is read as 1) counting parentheses; characters of srch match only at
    ''' nesting 0, so separators inside nested calls are passed over, and a ")" matches only when it
    ''' closes no inner "(". Returns the 1-based position or 0.
    ''' </summary>
    Private Function LookRight(ByVal txt As String, ByVal pos As Integer, ByVal srch As String) As Integer
        Dim ch As String
        Dim i, l As Integer
        Dim nestLevel As Integer

        LookRight = 0
        i = pos
        If i = 0 Then i = 1
        l = Len(txt)
        For i = i To l
            ch = Mid(txt, i, 1)
            If ch = "(" Then
                nestLevel = nestLevel + 1
            ElseIf ch = ")" And nestLevel > 0 Then
                nestLevel = nestLevel - 1
            ElseIf nestLevel = 0 And InStr(1, srch, ch, CompareMethod.Text) Then
                LookRight = i
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Re-translates on every edit so txtExcelExpr always shows the Excel form of the current text;
    ''' the index output of the translation is discarded.
    ''' </summary>
    Private Sub txtExpr_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExpr.TextChanged
        Dim tbls(xlaMaxCols()) As Object
        Dim JunkNDXNotUsed As Integer
        txtExcelExpr.Text = xlTranslateCriteria(txtExpr.Text, wksSchema, JunkNDXNotUsed, tbls, chkUseTableNomenclature.Checked)
    End Sub

    ''' <summary>
    ''' Every operator button inserts its text as plain text (type 0).
    ''' </summary>
    Private Sub Handle_Button_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click, Button10.Click, Button11.Click, Button12.Click, Button13.Click, Button14.Click, Button15.Click, Button17.Click, Button18.Click, Button2.Click, Button20.Click, Button21.Click, Button22.Click, Button23.Click, Button24.Click, Button25.Click, Button26.Click, Button27.Click, Button28.Click, Button3.Click, Button31.Click, Button32.Click, Button33.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click, Button8.Click, Button9.Click
        Add2Expr(GetButtonTag(eventSender), 0)
    End Sub

    ''' <summary>
    ''' Tag takes priority over the caption; a caption of "&amp;&amp;" is how WinForms shows a
    ''' literal "&amp;", so it is reduced to "&amp;".
    ''' </summary>
    Private Function GetButtonTag(ByVal btn As Object) As String
        If btn.tag <> "" Then
            GetButtonTag = CStr(btn.tag)
        Else
            GetButtonTag = CStr(btn.text)
            If GetButtonTag = "&&" Then GetButtonTag = "&"
        End If
    End Function
    Private Sub Add2Expr(ByVal sExpr As String, ByVal nExprType As Integer)
        Dim InsertChar As String
        Dim l As Integer
        Dim i, j, StartPos As Integer
        Dim rngCell As Microsoft.Office.Interop.Excel.Range
        Dim v As Object
        Dim vType As String
        Dim SaveCh As String
        Dim ch As String

        ' This is a string range test, so any text sorting from "0" to "9" (e.g. "7" or "12") and
        ' "." is inserted without padding, letting numbers be typed digit by digit; everything
        ' else is padded with spaces.
        Select Case sExpr
            Case "0" To "9", "."
                InsertChar = ""
            Case Else
                InsertChar = " "
        End Select

        l = Len(txtExpr.Text)
        ' i is the position of "(" and j that of the first separator after it, or of ")" when
        ' there are no parameters; the characters between them are selected. Appending
        ' "ABS(number)" to empty text gives i = 4 and j = 11, so SelectionStart 4 and length 6
        ' select "number".
        If nExprType = jwFUNCTION Then
            i = InStr(1, sExpr, "(", CompareMethod.Text)
            j = InStr(i, sExpr, localeListSeparator, CompareMethod.Text)
            If j <= 0 Then j = InStr(i, sExpr, ")", CompareMethod.Text) 'no parameters
            ' The template replaces the selection, and the placeholder offsets are counted from
            ' where that selection began.
            If txtExpr.SelectionLength > 0 Then
                StartPos = txtExpr.SelectionStart + i
                txtExpr.SelectedText = sExpr
                txtExpr.SelectionStart = StartPos
                txtExpr.SelectionLength = j - i - 1
            Else
                StartPos = l + i
                txtExpr.Text = txtExpr.Text & sExpr & " "
                txtExpr.SelectionStart = StartPos
                txtExpr.SelectionLength = j - i - 1
            End If
        Else
            ' sExpr is a pair of quotes. A selection longer than one character is wrapped in
            ' quotes; otherwise "" and a space are appended and the caret goes between the quotes.
            If sExpr = """""" Then
                If txtExpr.SelectionLength > 1 Then
                    txtExpr.SelectedText = """" & txtExpr.SelectedText & """"
                Else
                    StartPos = l + 1
                    txtExpr.Text = txtExpr.Text & sExpr & " "
                    txtExpr.SelectionStart = StartPos
                End If

            ElseIf sExpr = "@cell" Then
                ' The form is hidden while the user picks a cell on Sheet, starting at row 2 in
                ' the column of the selected list item; it returns if no cell comes back or the
                ' value is Nothing.
                Me.Hide()
                rngCell = xlGetUserCell(2, lstColumns.SelectedIndex + 1, aaMsg(1947, "Select Cell", False), aaMsg(1947, "Select Cell", False), Sheet)
                Me.Show()
                Me.Select()
                If rngCell Is Nothing Then Exit Sub
                v = rngCell.Value()
                If v Is Nothing Then Exit Sub
                If txtExpr.SelectionLength > 1 Then 'text is selected so replace it
                    txtExpr.SelectedText = CStr(v)
                Else
                    ' Strings are quoted and dates wrapped in "#"; the caret goes after the
                    ' trailing space. Appending "ab" to 3 characters adds 5, and StartPos = 3 + 2
                    ' + 3 = 8.
                    vType = TypeName(v)
                    Select Case vType
                        Case "String"
                            txtExpr.Text = txtExpr.Text + """" + v + """ "
                            StartPos = l + Len(v) + 3
                            txtExpr.SelectionStart = StartPos
                        Case "Date"
                            txtExpr.Text = txtExpr.Text + "#" + v + "# "
                            StartPos = l + Len(CStr(v)) + 3
                            txtExpr.SelectionStart = StartPos
                        Case Else
                            txtExpr.Text = txtExpr.Text & CStr(v) & " "
                            StartPos = l + Len(CStr(v)) + 1
                            txtExpr.SelectionStart = StartPos
                    End Select
                End If
            Else
                If txtExpr.SelectionLength > 0 Then
                    txtExpr.SelectedText = sExpr
                Else
                    ' No leading pad is added at the start of the text or after a space. Because
                    ' Mid is 1-based, Mid(text, SelectionStart, 1) is the character just left of
                    ' the caret.
                    If txtExpr.SelectionStart = 0 Then
                        txtExpr.SelectedText = sExpr & InsertChar
                    Else
                        If Mid(txtExpr.Text, txtExpr.SelectionStart, 1) = " " Then
                            txtExpr.SelectedText = sExpr & InsertChar
                        Else
                            txtExpr.SelectedText = InsertChar & sExpr & InsertChar
                        End If
                    End If
                End If

                ' After a padded insert, the caret steps over spaces, separators and ")". If the
                ' last character passed was a separator, the next argument is selected, so
                ' repeated clicks fill a function's parameters one after another.
                If InsertChar = " " Then
                    ch = Mid(txtExpr.Text, txtExpr.SelectionStart + 1, 1)
                    SaveCh = ""
                    Do While ch = " " Or ch = localeListSeparator Or ch = ")"
                        txtExpr.SelectionStart = txtExpr.SelectionStart + 1
                        SaveCh = ch
                        ch = Mid(txtExpr.Text, txtExpr.SelectionStart + 1, 1)
                    Loop

                    If SaveCh = localeListSeparator Then
                        txtExpr.SelectionLength = FindNextFuncParm(txtExpr.Text, txtExpr.SelectionStart + 1)
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Counts characters from 1-based nStart until a separator or unmatched ")" at nesting 0, or
    ''' the end, and returns that count as a selection length. In "F(1,ab,c)" with nStart on "a"
    ''' (5), it stops at the "," and returns 2.
    ''' </summary>
    Function FindNextFuncParm(ByVal sExpr As String, ByVal nStart As Integer) As Integer
        Dim i, l As Integer
        Dim ch As String

        i = 0
        Dim NestedLevel As Integer = 0
        l = Len(sExpr)
        Do While i + nStart <= l
            ch = Mid(sExpr, nStart + i, 1)
            Select Case ch
                Case localeListSeparator
                    If NestedLevel = 0 Then Exit Do
                Case "("
                    NestedLevel = NestedLevel + 1
                Case ")"
                    If NestedLevel = 0 Then Exit Do
                    NestedLevel = NestedLevel - 1
            End Select
            i = i + 1
        Loop
        FindNextFuncParm = i

    End Function

    Private Sub Button19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button19.Click
        Dim rw, cl As Integer
        Dim rng As Microsoft.Office.Interop.Excel.Range
        Dim e As Object
        Dim tp As String

        ' The picker starts at the active selection's row and column; the value is then inserted
        ' as "text", #date# or plain text.
        rw = AddinModule.ExcelApp.Selection.Row
        cl = AddinModule.ExcelApp.Selection.Column
        Me.Hide()
        rng = xlGetUserCell(rw, cl, aaMsg(1945, "Select Range Of Values", False), aaMsg(1946, "Select Range", False), wksSchema.Sheet)
        Me.Show()
        Me.Select()
        If rng Is Nothing Then Exit Sub
        e = rng.Value()
        On Error Resume Next
        tp = TypeName(e)
        Select Case tp
            Case "String"
                Add2Expr("""" & e & """", jwSTRING)
            Case "Date"
                Add2Expr("#" & e & "#", jwSTRING)
            Case Else
                Add2Expr(CStr(e), jwSTRING)
        End Select
    End Sub

    Private Sub cmbFunctionTypes_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbFunctionTypes.SelectedIndexChanged
        If bLoadingFunctionTypes Or cmbFunctionTypes.SelectedIndex < 0 Then Exit Sub
        ' Combo position n maps to FunctionTypesIndex(n + 1) because that map is 1-based.
        Call LoadFunctions(FunctionTypesIndex(cmbFunctionTypes.SelectedIndex + 1))
    End Sub

    ''' <summary>
    ''' Lists templates from index i until a line not starting with "=" or the end of xlFuncs. Each
    ''' "=NAME(p1,p2)" is split at the commas used in the file, empty parameters are dropped, and
    ''' the rest are joined with localeListSeparator. "=ROUND(number,num_digits)" with ";" becomes
    ''' "ROUND(number;num_digits)" if the name is left unchanged by xlTranslateFunctionName.
    ''' </summary>
    Private Sub LoadFunctions(ByVal i As Integer)
        Dim emyfunc_Renamed, Fname, FParams As String
        Dim astr() As String
        Dim c As Integer
        Dim l, r, t As Integer

        lstFunctions.Items.Clear()
        c = i
        Do While c <= nxlFuncs
            Dim mstrFunc As String
            mstrFunc = CStr(xlFuncs(c))
            If Mid(mstrFunc, 1, 1) <> "=" Then Exit Do
            l = InStr(1, mstrFunc, "(")
            r = InStr(1, mstrFunc, ")")
            FParams = ""
            ' Parameters are read only when ")" comes at least two characters after "("; "()"
            ' leaves FParams empty.
            If r - l > 1 Then FParams = Mid(mstrFunc, l + 1, r - l - 1)
            Fname = Mid(CStr(mstrFunc), 2, l - 2)
            astr = ParseString((FParams), ",", 16)

            Fname = xlTranslateFunctionName(Fname)
            emyfunc_Renamed = Fname & "("

            ' Only the first eight parsed parameters are used.
            For t = 1 To 8
                If Not astr(t) = "" Then
                    emyfunc_Renamed = emyfunc_Renamed & astr(t) & localeListSeparator
                End If
            Next

            ' The trailing separator added by the loop is replaced with ")".
            If emyfunc_Renamed.EndsWith(localeListSeparator) Then
                emyfunc_Renamed = Mid(emyfunc_Renamed, 1, Len(emyfunc_Renamed) - 1) & ")"
            Else
                emyfunc_Renamed = emyfunc_Renamed + ")"
            End If

            lstFunctions.Items.Add(emyfunc_Renamed)
            c = c + 1
        Loop
        Init = True
        lstFunctions.SelectedIndex = 0
        Init = False

    End Sub

    Private Sub lstColumns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstColumns.Click
        ' Clicks during setup or macro playback are ignored. With table nomenclature on, the name
        ' is bracketed as [Name].
        If Initializing Or gMacroPlayback > 0 Then Exit Sub
        If lstColumns.SelectedIndex >= 0 Then
            If chkUseTableNomenclature.Checked Then
                Call Add2Expr("[" & lstColumns.Text & "]", jwSTRING)
            Else
                Call Add2Expr(lstColumns.Text, jwSTRING)
            End If
            adDoEvents(-1)
        End If
    End Sub

    Private Sub lstFunctions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstFunctions.Click
        If Initializing Or gMacroPlayback > 0 Then Exit Sub
        ' A function is inserted only while a column is selected.
        If lstColumns.SelectedIndex >= 0 Then Call Add2Expr(lstFunctions.Text, jwFUNCTION)
    End Sub

End Class
