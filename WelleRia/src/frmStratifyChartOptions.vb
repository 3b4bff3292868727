' Lets the user pick which series to chart for a Stratify or Aging result, and writes the choice
' back. Initialize fills a checked list with Count and % of Total Count, and adds a total field
' and its percentage when a total field number is given. It then checks items from saved settings
' and from the shared StratifyChartColumns slots. Done packs the checked indices into those slots
' and saves the settings under "Aging" or "Stratify", depending on the parent form's name.
Imports System.Windows.Forms
Public Class frmStratifyChartOptions

	Const SettingsType As String = "frmStratifyChartOptions"

	Private parent_Form As Form 'Advanced data form object
	Private bTotal As Boolean
	Private Initializing As Boolean = True

	Public Function Initialize(ByVal TotalFieldNo As Integer, ByVal TotalField As String, ByVal ParentFrm As Form) As Boolean
		If Not adFormInitialize(Me, False) Then Return False
		parent_Form = ParentFrm

		'Initialize check list box
		lstSeries.Items.Clear()
		lstSeries.Items.Add(aaMsg(1926, "Count", False))
		lstSeries.Items.Add(aaMsg(2461, "% of Total Count", False))


		' Saved settings are kept under a separate section for each parent form, so Aging and
		' Stratify charts remember their choices independently.
		If parent_Form.Name = "frmAging" Then
			lstSeries.SetItemChecked(0, xlaGetSetting("Aging", "ChartCount", True, False))
			lstSeries.SetItemChecked(1, xlaGetSetting("Aging", "ChartPctOfCount", True, False))
		Else
			lstSeries.SetItemChecked(0, xlaGetSetting("Stratify", "ChartCount", True, False))
			lstSeries.SetItemChecked(1, xlaGetSetting("Stratify", "ChartPctOfCount", True, False))

		End If

		bTotal = False
		' bTotal records whether items 2 and 3 exist, so Done only saves total-related settings
		' when they do.
		If TotalFieldNo > 0 Then
			bTotal = True
			lstSeries.Items.Add(TotalField)
			lstSeries.Items.Add(aaMsg(2462, "% of Total ", False) & TotalField)
			If parent_Form.Name = "frmAging" Then
				lstSeries.SetItemChecked(2, xlaGetSetting("Aging", "ChartPctOfTotal", True, False))
			Else
				lstSeries.SetItemChecked(2, xlaGetSetting("Stratify", "ChartPctOfTotal", True, False))
			End If
			' Slot 1 equal to -1 means no series was stored. The default is then the % of total
			' item, or Count when there is no total field.
			If StratifyChartColumns(1) = -1 Then
				lstSeries.SelectedIndex = 2
				lstSeries.SetItemChecked(2, True)
			End If
		ElseIf StratifyChartColumns(1) = -1 Then
			lstSeries.SelectedIndex = 0
			lstSeries.SetItemChecked(0, True)
		End If
		' Stored indices only add checks on top of the saved settings and never clear one. An
		' index beyond the current item count is skipped by On Error Resume Next instead of
		' raising.
		If StratifyChartColumns(1) <> -1 Then
			Dim i As Integer
			For i = 1 To 8
				If StratifyChartColumns(i) <> -1 Then
					On Error Resume Next
					lstSeries.SetItemChecked(StratifyChartColumns(i), True)
					On Error GoTo 0
				End If
			Next i
		End If
		Initializing = False
		Return True
	End Function

	Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		adFormDispose(Me, False)
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Sub cmdDone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDone.Click
		If lstSeries.CheckedItems.Count <= 0 Then
			jwMsgBox(aaMsg(2467, "You have not selected a column to chart.", False), True)
			Exit Sub
		End If
		Dim ColCount As Integer = 1
		Dim StratColCount As Integer = 1

		' Checked list indices are packed into slots from 1 upward. For example, if items 0 and 2
		' are checked, slot 1 gets 0, slot 2 gets 2, and slots 3 to 8 get -1.
		For ColCount = 1 To lstSeries.Items.Count
			If lstSeries.GetItemChecked(ColCount - 1) Then
				StratifyChartColumns(StratColCount) = ColCount - 1
				StratColCount = StratColCount + 1
			End If
		Next
		For StratColCount = StratColCount To 8
			StratifyChartColumns(StratColCount) = -1
		Next
		If parent_Form.Name = "frmAging" Then
			xlaSaveSettingChecked("Aging", "ChartCount", lstSeries.GetItemChecked(0))
			xlaSaveSettingChecked("Aging", "ChartPctOfCount", lstSeries.GetItemChecked(1))
			If bTotal Then
				xlaSaveSettingChecked("Aging", "ChartPctOfTotal", lstSeries.GetItemChecked(2))
			End If
		Else
			xlaSaveSettingChecked("Stratify", "ChartCount", lstSeries.GetItemChecked(0))
			xlaSaveSettingChecked("Stratify", "ChartPctOfCount", lstSeries.GetItemChecked(1))
			If bTotal Then
				xlaSaveSettingChecked("Stratify", "ChartPctOfTotal", lstSeries.GetItemChecked(2))
				xlaSaveSettingChecked("Stratify", "ChartMinimumValue", lstSeries.GetItemChecked(3))
			End If
		End If
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
		DisplayHelpTopic("")
	End Sub

End Class
