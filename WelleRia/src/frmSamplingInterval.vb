' Computes an MUS/PPS sampling interval, sample size and basic precision from a population total,
' materiality, expected misstatement and a chosen risk level, and can write the results to a new
' worksheet. Initialize must be called first: it creates the clsMUS instance, fills the risk list,
' restores saved inputs and sums the amount column into the population box. Editing any input or
' changing the risk clears the computed boxes. cmdDone validates the inputs, computes the results,
' pushes the interval to the parent form, saves the inputs and only then enables cmdToSheet.
#Region "Imports"

Imports System.Windows.Forms
Imports WelleRia.modExcelInternational
Imports WelleRia.modConversionUtils
Imports WelleRia.modExcelUtils
Imports Excel = Microsoft.Office.Interop.Excel

#End Region ' Imports

Friend Class frmSamplingInterval

#Region "Constants and Enumerations"

    Private Const SettingsType As String = "Sampling Interval"

#End Region ' Constants

#Region "Object Variable Declarations"

    ''' <summary>
    ''' Declared as Object, so the txtSI access in cmdDone_Click is late-bound and resolved only at
    ''' run time.
    ''' </summary>
    Public parent_Form As Object
    Public MUS As clsMUS
    Public amtField As String
    ''' <summary>
    ''' Risk percentage (1, 5, 10, 15 or 20), set only by cmbRisks_SelectedIndexChanged and passed
    ''' to CalculateSamplingInterval.
    ''' </summary>
    Public Risk As Integer

#End Region ' Object Variable Declarations

#Region "Data Storage"

#End Region ' Data Storage

#Region "General Form Variable Declarations"

    Private Initializing As Boolean = True

#End Region ' General Form Variable Declarations

    Public Function Initialize(ByVal Amt As String, _
            ByVal pForm As Windows.Forms.Form) As Boolean
        If Not adFormInitialize(Me, False) Then Return False
        amtField = Amt
        parent_Form = pForm
        ' MUS must exist before SelectedIndex is set below, because that assignment raises
        ' SelectedIndexChanged, which calls MUS.
        MUS = New clsMUS
        cmbRisks.Items.Add("1%")
        cmbRisks.Items.Add("5%")
        cmbRisks.Items.Add("10%")
        cmbRisks.Items.Add("15%")
        cmbRisks.Items.Add("20%")
        ' The saved value is the list index stored by cmdDone_Click, not a percentage; the default
        ' 1 selects "5%". Setting it fires SelectedIndexChanged, which sets Risk and the factor
        ' boxes.
        cmbRisks.SelectedIndex = xlaGetSetting("Sampling", "PPS_Risk", 1, True)
        txtMateriality.Text = xlaGetSetting("Sampling", "PPS_Materiality", "", False)
        txtExpected.Text = xlaGetSetting("Sampling", "PPS_ExpectedMisstatement", "", False)

        Dim Col As Integer
        Dim Vals As Object
        Dim nLastVal As Integer
        Col = wksSchema.ColumnNumber(Amt, True)
        ' The loop starts at index 2, so the first element is left out of the sum; e.g. remaining
        ' values 100 and 250.5 give a population of "350.50".
        Vals = wksSchema.ColumnValues(Col, 0, 0)
        nLastVal = UBound(Vals)
        Dim Sum As Double = 0
        For x As Integer = 2 To nLastVal
            Sum += Vals(x, 1)
        Next
        txtPopulation.Text = Format(Sum, xlLocaleFormat("#,##0.00"))
        Initializing = False
        Initialize = True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles Me.FormClosing
        adFormDispose(Me, False)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmbRisks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRisks.SelectedIndexChanged
        ' Each list position maps to the matching percentage, and both factors are taken from MUS
        ' at that risk, with 0 passed as the first reliability argument.
        Select Case cmbRisks.SelectedIndex
            Case 0
                Risk = 1
                txtExpansion.Text = Me.MUS.ExpansionFactor(1)
                txtReliability.Text = Me.MUS.ReliabilityFactor(0, 1)
            Case 1
                Risk = 5
                txtExpansion.Text = Me.MUS.ExpansionFactor(5)
                txtReliability.Text = Me.MUS.ReliabilityFactor(0, 5)
            Case 2
                Risk = 10
                txtExpansion.Text = Me.MUS.ExpansionFactor(10)
                txtReliability.Text = Me.MUS.ReliabilityFactor(0, 10)
            Case 3
                Risk = 15
                txtExpansion.Text = Me.MUS.ExpansionFactor(15)
                txtReliability.Text = Me.MUS.ReliabilityFactor(0, 15)
            Case 4
                Risk = 20
                txtExpansion.Text = Me.MUS.ExpansionFactor(20)
                txtReliability.Text = Me.MUS.ReliabilityFactor(0, 20)
        End Select
        ' Any earlier result no longer matches the new risk, so it is blanked.
        ClearSamplingInterval()
    End Sub

    Private Sub ClearSamplingInterval()
        txtSamplingInterval.Text = ""
        txtSampleSize.Text = ""
        txtBP.Text = ""
    End Sub

    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim dPopulation As Double
        Dim dMateriality As Double
        Dim dExpected As Double
        Dim dSamplingInterval As Double
        Dim lSampleSize As Integer

        ' A population of zero is accepted here; it relaxes the materiality check and makes the
        ' sample size "n/a" below.
        dPopulation = jwCDbl(txtPopulation.Text)
        If dPopulation < 0 Then
            Call jwMsgBox(aaMsg(2785, "Invalid population value (must be > 0)", False), True)
            Exit Sub
        End If
        dMateriality = jwCDbl(txtMateriality.Text)
        If (dPopulation > 0) Then
            ' With a population, materiality must lie strictly between 0 and the population; e.g.
            ' population 1,000,000 allows 1 to 999,999.99.
            If (dMateriality <= 0) Or (dMateriality >= dPopulation) Then
                Call jwMsgBox(aaMsg(3202, "Invalid materiality value (must be > 0 and < Population)", False), True)
                Exit Sub
            End If
        ElseIf (dMateriality <= 0) Then
            Call jwMsgBox(aaMsg(2787, "Invalid materiality value (must be > 0)", False), True)
            Exit Sub
        End If
        dExpected = jwCDbl(txtExpected.Text)
        ' Expected misstatement must be below half the materiality, e.g. under 25,000 when
        ' materiality is 50,000.
        If (dExpected < 0) Or (dExpected >= (dMateriality / 2)) Then
            Call jwMsgBox(aaMsg(2788, "Invalid expected misstatement value (must be >= 0 and less than half the materiality value)", False), True)
            Exit Sub
        End If
        dSamplingInterval = MUS.CalculateSamplingInterval(Risk, dMateriality, dExpected)
        ' A small interval only triggers a warning; the calculation still continues.
        If dSamplingInterval < 1 Then
            Call jwMsgBox(aaMsg(2955, "Warning: The resulting sampling interval is less than 1", False), True)
        End If
        txtSamplingInterval.Text = Format(dSamplingInterval, xlLocaleFormat("#,##0"))
        ' BasicPrecision takes no arguments, so it relies on the preceding
        ' CalculateSamplingInterval call on the same MUS instance.
        txtBP.Text = Format(MUS.BasicPrecision(), xlLocaleFormat("#,##0.00"))
        If (dPopulation > 0) Then
            If (dSamplingInterval <= 0) Then
                lSampleSize = 0
            Else
                ' Assigning the Double quotient to an Integer rounds it; e.g. 1,000,000 / 30,000 =
                ' 33.33 gives 33.
                lSampleSize = dPopulation / dSamplingInterval
            End If
            txtSampleSize.Text = Format(lSampleSize, xlLocaleFormat("#,##0"))
        Else
            txtSampleSize.Text = aaMsg(2789, "n/a", False)
        End If

        parent_Form.txtSI.text = txtSamplingInterval.Text

        ' Saving happens only after a successful calculation, so Initialize restores the last
        ' validated inputs.
        xlaSaveSetting("Sampling", "PPS_Materiality", txtMateriality.Text)
        xlaSaveSetting("Sampling", "PPS_ExpectedMisstatement", txtExpected.Text)
        xlaSaveSetting("Sampling", "PPS_Risk", cmbRisks.SelectedIndex)

        ' The sheet button is enabled only here, so the export always follows a completed
        ' calculation.
        cmdToSheet.Enabled = True
    End Sub

    Private Sub cmdToSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToSheet.Click
        Dim Cs As String
        Dim StartRow As Integer
        Dim Row As Integer
        Dim RiskRow As Integer

        ' An empty name from xlCreateNewSheet ends the export without writing anything.
        Cs = xlCreateNewSheet(aaMsg(2790, SettingsType))
        If Cs = "" Then Return

        Dim NewSheet As Excel.Worksheet = AddinModule.ExcelApp.ActiveSheet
        If NewSheet Is Nothing Then Return

        Row = 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2791, "MUS/PPS Sampling Interval Calculation")
        On Error Resume Next
        NewSheet.Range(xlMakeCellRange(Row, 1)).Font.Bold = True
        On Error GoTo 0
        ' Row 2 is left blank; the value block starts at row 3 and StartRow marks its top for the
        ' formatting below.
        Row = Row + 2
        StartRow = Row
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2792, "Population Value")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtPopulation.Text)
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2793, "Tolerable Misstatement (Materiality)")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtMateriality.Text)
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2794, "Expected Misstatement")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtExpected.Text)
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2795, "Risk")
        ' Stored as a fraction, e.g. 5 becomes 0.05, so the percent format applied at the end
        ' shows 5.00%.
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = Risk / 100
        RiskRow = Row
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2796, "Expansion Factor")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtExpansion.Text)
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2797, "Reliability Factor")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtReliability.Text)
        xlUnderLineRange(NewSheet, xlMakeCellRange(Row, 2))
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2790, SettingsType)
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtSamplingInterval.Text)
        ' Skipping a row leaves a blank line between the interval and the sample-size rows.
        Row = Row + 2
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2798, "Approximate Sample Size")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtSampleSize.Text)
        Row = Row + 1
        NewSheet.Range(xlMakeCellRange(Row, 1)).Value = aaMsg(2799, "Basic Precision")
        NewSheet.Range(xlMakeCellRange(Row, 2)).Value = jwCDbl(txtBP.Text)
        ' Bold the values
        Row = Row + 1
        On Error Resume Next
        NewSheet.Range(xlMakeRange(StartRow, 2, Row - 1, 2)).Font.Bold = True
        On Error GoTo 0
        ' The general number format covers the whole value column first; the risk cell is
        ' reformatted as a percentage afterwards, and swapping the two lines would lose the
        ' percent display.
        NewSheet.Range(xlMakeRange(StartRow, 2, Row - 1, 2)).NumberFormat = xlLocaleFormat("#,###.00")
        NewSheet.Range(xlMakeCellRange(RiskRow, 2)).NumberFormat = "0.00%"

        NewSheet.Range(xlMakeRange(StartRow, 1, Row - 1, 1)).Columns.AutoFit()
        NewSheet.Range(xlMakeRange(StartRow, 2, Row - 1, 2)).Columns.AutoFit()
    End Sub

    Private Sub txtPopulation_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPopulation.TextChanged
        ' Each input change invalidates the shown results, so the computed boxes are cleared
        ' rather than left stale.
        ClearSamplingInterval()
    End Sub

    Private Sub txtExpected_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExpected.TextChanged
        ClearSamplingInterval()
    End Sub

    Private Sub txtMateriality_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMateriality.TextChanged
        ClearSamplingInterval()
    End Sub
End Class
