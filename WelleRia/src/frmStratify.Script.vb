' Lets a recorded script drive the Stratify form and writes that script's text. BandGrid exposes
' band grid cells by row and column, so generated lines such as "…Form.BandGrid(1, 1) = "0"" can
' fill the grid on replay. EmitSettings and the EmitScript subs write band interval cells (columns
' 1 and 2) and sample size cells (column 7) for bands 1 to nBands. Each Emit sub, except
' EmitScriptDone, sets gMacroRecord to True while it writes and clears it afterwards.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

''' <summary>
''' The main form for the Stratify procedure. 
''' </summary>
''' <remarks>The other subs in this file are the settings, scripts, and help functions 
''' as well as the click event subs for the form-level buttons.</remarks>
Partial Public Class frmStratify
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Default indexed property, so form(r, c) works as well. A failed read returns an empty string
	''' instead of raising, and a failed write is silently dropped.
	''' </summary>
	Default Public Property BandGrid(ByVal r As Integer, ByVal c As Integer) As Object
		Get
			Try
				BandGrid = Grid(r, c)
			Catch ex As Exception
				BandGrid = ""
			End Try
		End Get
		Set(ByVal value As Object)
			Try
				Grid(r, c) = value
			Catch ex As Exception
			End Try
		End Set
	End Property

	''' <summary>
	''' After the settings menu closes, key state is re-evaluated and the grid is returned to its
	''' home position.
	''' </summary>
	Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
		ShowSettingsMenu(Me, SettingsType)
		EnableKeys()
		GridHome()
	End Sub

#Region "script"
	'This function creates a string to be used making a VBA script
	Public Sub EmitSettings(ByVal fil As String)
		' Nothing is written while gMacroRecord is True or when CheckBands fails.
		If gMacroRecord Then Exit Sub
		If Not CheckBands Then Exit Sub

		' Clears the key count so keys from an earlier run do not carry over. A failed group field
		' check stops here, before any line is written.
		StratKeys.nKeys = 0
		If chkGroup.Checked Then
			If Not CheckAndSetGroupFields(Me, StratKeys, wksSchema, False, False) Then Exit Sub
		End If

		'Standard settings line
		ScriptEmitFormSettings(Me, SettingsType, fil, "", False)
		ScriptEmitLine("' ----- " & THISAPP & ": Set band intervals")
		Dim j As Integer
		' Each band gives two lines. For example, band 1 with Grid(1,1)=0 and Grid(1,2)=100 emits
		' BandGrid(1, 1) = "0" and BandGrid(1, 2) = "100", so values always reach the script as
		' quoted strings.
		For j = 1 To nBands
			ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.BandGrid(" & j & ", " & 1 & ") = " & Chr(34) & Grid(j, 1) & Chr(34))
			ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.BandGrid(" & j & ", " & 2 & ") = " & Chr(34) & Grid(j, 2) & Chr(34))
		Next
		ScriptEmitLine("")
		ScriptEmitLine("' ----- " & THISAPP & ": Set sample size values")
		For j = 1 To nBands
			ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.BandGrid(" & j & ", " & 7 & ") = " & Chr(34) & Grid(j, 7) & Chr(34))
		Next
		ScriptEmitLine("")

		' Writes the closing part of the script to fil.
		ScriptEmitFinit(fil, True)
	End Sub

#End Region

#Region "help"
	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		DisplayHelpTopic("")
	End Sub
#End Region

#Region "frmStratify script support"
	Private Sub chkChart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkChart.CheckedChanged
		EnableKeys()
	End Sub

	Private Sub EmitScriptInit()
		gMacroRecord = True
		ScriptEmitInit(SettingsType, False)
		gMacroRecord = False
	End Sub

	Private Sub EmitScriptStratify()
		GetMacroRecorderCodeModule()
		gMacroRecord = True

		' Uses the same group key check as EmitSettings, but clears gMacroRecord before leaving on
		' failure so the flag is not left set.
		StratKeys.nKeys = 0
		If chkGroup.Checked Then
			If Not CheckAndSetGroupFields(Me, StratKeys, wksSchema, False, False) Then
				gMacroRecord = False
				Exit Sub
			End If
		End If

		ScriptEmitLine("' ----- " & THISAPP & " Settings: " & SettingsType)

		' Element 0 of lstReq and iCol is filled but sits outside the 1-based entries, with two
		' lists and nKeys columns.
		Dim lstReq(2) As String 'Validate at least one totals list has been selected
		lstReq(0) = ""
		lstReq(1) = lstTotals.Text
		lstReq(2) = lstTotals1.Text

		Dim iCol(3) As Integer
		iCol(0) = 0
		iCol(1) = StratKeys.ColumnNo(1)
		iCol(2) = StratKeys.ColumnNo(2)
		iCol(3) = StratKeys.ColumnNo(3)
		ScriptEmitRequiredFieldsEX(2, lstReq, StratKeys.nKeys, iCol, wksSchema, False)
		ScriptEmitFormLoad(SettingsType, "")
		ScriptEmitFormControls(Me, "dtp", False)

		'write script to set up stratify grid
		ScriptEmitLine("' ----- " & THISAPP & ": Set band intervals")
		Dim j As Integer
		For j = 1 To nBands
			ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.BandGrid(" & j & ", " & 1 & ") = " & Chr(34) & Grid(j, 1) & Chr(34))
			ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.BandGrid(" & j & ", " & 2 & ") = " & Chr(34) & Grid(j, 2) & Chr(34))
		Next

		ScriptEmitLine("")
		' The button click is emitted after the grid lines, so on replay the bands are set before
		' the stratify runs.
		ScriptEmitButtonClick(SettingsType)
		gMacroRecord = False
	End Sub

	Private Sub EmitScriptSample()
		gMacroRecord = True
		ScriptEmitLine("' ----- " & THISAPP & ": Set sample size values")
		Dim j As Integer
		For j = 1 To nBands
			ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.BandGrid(" & j & ", " & 7 & ") = " & Chr(34) & Grid(j, 7) & Chr(34))
		Next

		ScriptEmitLine("")
		'Simulate clicking button to fill band sample sizes
		ScriptEmitButtonClick("Sample")
		gMacroRecord = False
	End Sub

	''' <summary>
	''' Unlike the other Emit subs, this one does not touch gMacroRecord.
	''' </summary>
	Private Sub EmitScriptDone()
		ScriptEmitButtonClick("Done")
	End Sub

	Private Sub EmitScriptFinit()
		gMacroRecord = True
		ScriptEmitFinit("", False)
		gMacroRecord = False
	End Sub

#End Region

End Class
