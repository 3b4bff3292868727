' Declares the controls and shared state of a query-by-example dialog that works on Excel ranges.
' It has group boxes for columns, criteria and text, date and number options, checkboxes for each
' test and command buttons. It also holds search-item arrays, cell-processing counters, frame
' positions and preview state. The Imports alias lets fields such as originalRange be typed as
' Excel.Range.
Imports Excel = Microsoft.Office.Interop.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmQBE
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws.
        Try
            ' Managed components are released only when disposing is True, as on an explicit
            ' Dispose. A finalizer call skips them, and Nothing is skipped when the form created
            ' no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents frameColumns As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents frameCriteria As System.Windows.Forms.GroupBox
    Friend WithEvents frameCommon As System.Windows.Forms.GroupBox
    Friend WithEvents frameText As System.Windows.Forms.GroupBox
    Friend WithEvents frameDates As System.Windows.Forms.GroupBox
    Friend WithEvents frameNumbers As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRangeEQ As System.Windows.Forms.Button
    Friend WithEvents cmdRangeContaining As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkPunctuation As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpperCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkLowerCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkMixedCase As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlankItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlankDates As System.Windows.Forms.CheckBox
    Friend WithEvents chkItemsYoungerThan As System.Windows.Forms.CheckBox
    Friend WithEvents chkItemsOlderThan As System.Windows.Forms.CheckBox
    Friend WithEvents chkNegativeItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkPositiveItems As System.Windows.Forms.CheckBox
    Friend WithEvents cmdPreview As System.Windows.Forms.Button

    Private Const SettingsType As String = "QBE"

    Private currentFrameType As Integer
    Private currentFrameDirty As Boolean
    Private currentFrameColumn As Integer
    ''' <summary>
    ''' A VB array declaration gives the upper bound, so with 150 each search list below has 151
    ''' slots, indices 0 to 150.
    ''' </summary>
    Public Const xlaMaxSearchList As Integer = 150
    Private ItemsContaining(xlaMaxSearchList) As Object
    Private ItemsEQ(xlaMaxSearchList) As Object
    ''' <summary>
    ''' Bound 1 gives these two arrays two slots each, indices 0 and 1.
    ''' </summary>
    Private ItemsGE(1) As Object
    Private ItemsLE(1) As Object
    Private totCellsToProcess As Integer
    Private totCellsProcessed As Integer
    Private vCellArray As Object
    Private bLeaveInteractive As Boolean

    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until a ReDim sizes it.
    ''' </summary>
    Private bSelectList() As Boolean
    Private bAnyItemsSelected As Boolean

    Private Frame1Top As Integer
    Private Frame1Left As Integer
    Private Frame2Top As Integer
    Private Frame2Left As Integer

    Private nRequiredFields As Integer
    Private RequiredFields As Object
    Private originalRange As Excel.Range


    Public bTag As Boolean = False
    Public Initializing As Boolean = True

    Private bPreviewed As Boolean = False
    Private PreviewedBookName As String = ""
    Private PreviewedSheetName As String = ""

    ''' <summary>
    ''' Only builds the designer controls, so every field keeps its declared default, for example
    ''' Initializing True and bTag False.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
