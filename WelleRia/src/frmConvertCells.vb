''' <summary>
''' Shows the cell conversions in a list, previews the current Excel selection in a grid, and runs
''' the chosen conversion on Done. Initialize must run first: it fills the list, draws the preview
''' and emits the script's form-load lines while gMacroRecord is briefly True. cmdDone_Click maps
''' the list index to an ExcelCellConversion routine and mode, resets the current sheet, then closes
''' the dialog with OK. UpdateSelectedRange can be called again to refresh the label and grid for a
''' new range.
''' </summary>
Public Class frmConvertCells

    ''' <summary>
    ''' One key passed to the settings menu, script init, form-load emission and settings emission,
    ''' so all four refer to the same saved entry.
    ''' </summary>
    Private Const SettingsType As String = "ConvertCells" 'Settings and Script

    ''' <summary>
    ''' The Cells group's conversions, captioned as the ribbon shows them; cmdDone_Click runs them by
    ''' their index here.
    ''' </summary>
    Private ReadOnly Conversions() As String = {"Cell Text To Proper Case", "Cell Text To Upper Case", "Cell Text To Lower Case",
        "Remove Leading Spaces", "Remove Trailing Spaces", "Remove Leading And Trailing Spaces", "Remove All Spaces",
        "Replace Multiple Spaces With Single Space", "Remove Non-Printing Characters", "Remove Non Alphabetic", "Remove Non Numeric",
        "Remove Non Alphanumeric", "Formulas To Values", "Cell Text To Dates", "Cells To Dates", "Cells To Numbers", "Cells To Text",
        "Add Leading Zeros"}

#Region " Initialization & Termination "

    ''' <summary>
    ''' Stays True until Initialize has finished every step.
    ''' </summary>
    Private Initializing As Boolean = True

    Public Function Initialize() As Boolean
        ' On failure the list stays empty and the caller gets False.
        If Not adFormInitialize(Me, True) Then Return False

        lstConversion.Items.AddRange(Conversions)
        lstConversion.SelectedIndex = 0
        UpdateSelectedRange(ExcelApp.Selection)

        AlwaysOnTop(Me, True)

        ' gMacroRecord is True only around the two script emissions and is cleared straight after.
        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")

        gMacroRecord = False
        Initializing = False

        Return True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        ' The same routine and mode as the dispatcher runs for the ribbon's button of this caption.
        Select Case lstConversion.SelectedIndex
            ' Reverses the list order into the case mode: index 0 (Proper) gives 2, 1 (Upper)
            ' gives 1, 2 (Lower) gives 0.
            Case 0 To 2 : ExcelCellConversion.xlValuesToCase(2 - lstConversion.SelectedIndex)
            ' Trim modes 0 to 4 follow the list order, so "Remove All Spaces" at index 6 passes 3.
            Case 3 To 7 : ExcelCellConversion.xlValuesToTrim(lstConversion.SelectedIndex - 3)
            Case 8 : ExcelCellConversion.xlRemoveNonPrintingChars()
            ' Modes start at 1: index 9 gives 1, 10 gives 2, 11 gives 3.
            Case 9 To 11 : ExcelCellConversion.xlRemoveAlphaNumeric(lstConversion.SelectedIndex - 8)
            Case 12 : ExcelCellConversion.xlFormulasToValues()
            Case 13 : ExcelCellConversion.xlTextValuesToDate()
            Case 14 : ExcelCellConversion.xlValuesToDate()
            Case 15 : ExcelCellConversion.xlValuesToNumbers()
            Case 16 : ExcelCellConversion.xlValuesToText(0)
            Case 17
                ' The default answer "0" means no conversion runs, while any other answer, such as
                ' "5", is parsed and passed as the width.
                Dim width As String = InputBox(aaMsg(3157, "Desired column width?", False), aaMsg(3158, "Add leading zeros", False), "0")
                If width <> "0" Then ExcelCellConversion.xlValuesToText(CInt(jwVal(width)))
        End Select

        ' Runs whichever conversion was chosen, including when the leading-zero prompt was
        ' answered with "0".
        oResources.SetCurrentSheet("")

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

#Region " Settings & Scripting "

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        Call ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

#End Region

#Region " Help "

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

#End Region


#Region " Select Range "

    Public Sub UpdateSelectedRange(ByVal oRange As Microsoft.Office.Interop.Excel.Range)
        Dim nR As Integer = oRange.Rows.Count
        Dim nC As Integer = oRange.Columns.Count

        ' The label gives the full selection size, such as "1000R x 3C", even when the preview
        ' below is cut down.
        lblSelection.Text = CStr(nR) & "R x " & CStr(nC) & "C"

        ' From here on, any failure is ignored and the method carries on with the next statement.
        On Error Resume Next
        ' The preview stops at the used range's row and column counts, as the conversions do.
        If nR > ExcelApp.ActiveSheet.UsedRange.Rows.Count Then nR = ExcelApp.ActiveSheet.UsedRange.Rows.Count
        If nC > ExcelApp.ActiveSheet.UsedRange.Columns.Count Then nC = ExcelApp.ActiveSheet.UsedRange.Columns.Count
        Dim v As Object = oRange.Resize(nR, nC).Value

        ' Row 0 holds the column letters, the rows below the selection's values.
        Grid.Rows.Count = nR + 1
        Grid.Cols.Count = nC
        For col As Integer = 1 To nC
            ' The header is the sheet's column letter: for a selection starting in column 3, grid
            ' column 0 shows column 3's letter.
            Grid(0, col - 1) = xlColumnLetter(oRange.Column + col - 1)
            For row As Integer = 1 To nR
                ' Clearing the error first means a stale error cannot make the next cell take the
                ' whole value.
                Err.Clear()
                ' A one-cell selection gives a single value rather than a 2-D array.
                Dim x = v(row, col)
                If Err.Number Then x = v
                Grid(row, col - 1) = x
            Next
        Next
    End Sub


#End Region
End Class
