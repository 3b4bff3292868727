''' <summary>
''' A dialog for choosing primary, secondary and tertiary grouping columns, each with an ascending
''' or descending option. Initialize fills the three combos either from the schema's data column
''' names or from a parent form's matching controls. Done checks the choices with
''' CheckAndSetGroupFields against the stored columns and schema. On success it copies the
''' selections back to the parent and closes with OK.
''' </summary>
Friend Class frmSelectGroupColumns
	Inherits System.Windows.Forms.Form
	
	Const SettingsType As String = "frmSelectGroupColumns"
	Dim Initializing As Boolean = True
	
	''' <summary>
	''' Typed as Object so the parent's cmbPSortCol, cmbSSortCol and cmbTSortCol are reached by late
	''' binding and must exist by those names.
	''' </summary>
	Dim oParentForm As Object = Nothing
	
	Dim oColumns As clsSortColumns
	
	Dim oSchema As clsWorksheetSchema
	
	Public Overloads Function Initialize(ByVal oParent As System.Windows.Forms.Form, oSch As clsWorksheetSchema, Optional oCols As clsSortColumns = Nothing) As Boolean
		Dim lCol As Integer
		
		' On failure it returns False before any control or field is set.
		If modForms.adFormInitialize(Me) = False Then Return False
		
		modForms.PositionForm(Me, 0)
		oParentForm = oParent
		oSchema = oSch
		' With no columns object passed, the shared gSelectedKeys is used.
		If oCols Is Nothing Then
			oColumns = gSelectedKeys
		Else
			oColumns = oCols
		End If
		
		If oParentForm Is Nothing Then
			cmbPSortCol.Items.Add(modUtils.aaMsg(1771, "None"))
			cmbSSortCol.Items.Add(modUtils.aaMsg(1771, "None"))
			cmbTSortCol.Items.Add(modUtils.aaMsg(1771, "None"))
			
			' "None" sits at index 0, so schema column n lands at combo index n: three data
			' columns give four items.
			For lCol = 1 To oSchema.nDataCols
				cmbPSortCol.Items.Add(oSchema.ColumnName(lCol))
				cmbSSortCol.Items.Add(oSchema.ColumnName(lCol))
				cmbTSortCol.Items.Add(oSchema.ColumnName(lCol))
			Next 
			cmbPSortCol.SelectedIndex = 0
			cmbSSortCol.SelectedIndex = 0
			cmbTSortCol.SelectedIndex = 0
		Else
			CopyCombo(oParentForm.cmbPSortCol, cmbPSortCol)
			CopyCombo(oParentForm.cmbSSortCol, cmbSSortCol)
			CopyCombo(oParentForm.cmbTSortCol, cmbTSortCol)
			
			' A parent lacking any of these option buttons leaves the dialog's defaults in place.
			On Error Resume Next
			optPSortA.Checked = oParentForm.optPSortA.Checked
			optPSortD.Checked = oParentForm.optPSortD.Checked
			optSSortA.Checked = oParentForm.optSSortA.Checked
			optSSortD.Checked = oParentForm.optSSortD.Checked
			optTSortA.Checked = oParentForm.optTSortA.Checked
			optTSortD.Checked = oParentForm.optTSortD.Checked
		End If 
		
		Initializing = False
		Return True
	End Function
	
	''' <summary>
	''' Replaces every item in d with those of s and mirrors the selection; a source index of -1
	''' leaves nothing selected.
	''' </summary>
	Private Sub CopyCombo(ByVal s As System.Windows.Forms.ComboBox, ByVal d As System.Windows.Forms.ComboBox)
		Dim lItem As Integer
		
		d.Items.Clear()
		For lItem = 0 To s.Items.Count - 1
			d.Items.Add(s.Items.Item(lItem))
		Next 
		
		d.SelectedIndex = s.SelectedIndex
	End Sub
	
	Private Sub Handle_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		
	End Sub
	
	Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub
	
	Private Sub cmdDone_Click(sender As Object, e As System.EventArgs) Handles cmdDone.Click
		' A failed check leaves the dialog open and the parent untouched.
		If CheckAndSetGroupFields(Me, oColumns, oSchema) = False Then Exit Sub
		
		If oParentForm Is Nothing = False Then
			CopyCombo(cmbPSortCol, oParentForm.cmbPSortCol)
			CopyCombo(cmbSSortCol, oParentForm.cmbSSortCol)
			CopyCombo(cmbTSortCol, oParentForm.cmbTSortCol)
			
			' Any option button the parent lacks is skipped, and the remaining ones are still
			' copied.
			On Error Resume Next
			oParentForm.optPSortA.Checked = optPSortA.Checked
			oParentForm.optPSortD.Checked = optPSortD.Checked
			oParentForm.optSSortA.Checked = optSSortA.Checked
			oParentForm.optSSortD.Checked = optSSortD.Checked
			oParentForm.optTSortA.Checked = optTSortA.Checked
			oParentForm.optTSortD.Checked = optTSortD.Checked
		End If 
		
		Me.DialogResult = Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub
End Class
