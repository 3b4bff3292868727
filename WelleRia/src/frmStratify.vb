' Declares the controls and working state of a Windows Forms dialog whose buttons cover
' stratifying, sampling, band filling, grid row editing, settings and chart options. The
' constructor builds the controls through InitializeComponent, and Dispose releases the component
' container before handing off to the base form's cleanup.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Drawing.Color
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmStratify
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls through Handles clauses, and rebinds
    ''' them if a field is reassigned.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxButtons As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdDone As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdStratify As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFloatGrid As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdAutoFill As System.Windows.Forms.Button
    Friend WithEvents cmdFixedBands As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSeed As System.Windows.Forms.Label
    Friend WithEvents cmdSample As System.Windows.Forms.Button
    Friend WithEvents cmdChartOptions As System.Windows.Forms.Button
    Friend WithEvents lblGroupColumns As System.Windows.Forms.Label
    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox

    Private Const SettingsType As String = "Stratify"
    ''' <summary>
    ''' Upper bound for the band arrays, so BandsHi and BandsLo each have 65 slots, indices 0
    ''' through 64.
    ''' </summary>
    Private Const xlMaxStratifyBands As Integer = 64
    ''' <summary>
    ''' Grid row ceiling of 20000, the same figure the rppMaxGroups note gives as its group-mode
    ''' threshold.
    ''' </summary>
    Private Const MaxStratGridRows As Integer = 20000
    Private Const pad As Integer = 190
    ''' <summary>
    ''' Starts True as soon as the form object is created, before the constructor body runs.
    ''' </summary>
    Private Initializing As Boolean = True
    Private Strat As New clsStratify
    Private StratKeys As New clsSortColumns
    Private bSaved As Boolean
    Private bPage1 As Boolean
    Private bCancel As Boolean
    Private StratifyDone As Boolean
    Private nStratifyAutoFillBands As Integer
    Private StratifyAutoFillBandWidth As Integer
    Private CurrentProfileColumn As Integer
    Private CurrentProfileColumnType As Integer
    Private CurrentProfileDateLow As Date
    Private CurrentProfileDateHigh As Date
    Private CurrentProfileDateRange As Integer
    Private CurrentProfileNumberLow As Double
    Private CurrentProfileNumberHigh As Double
    Private CurrentProfileNumberRange As Double
    Private bProfileClicked As Boolean
    Private nStratifyChartColumns As Integer
    ''' <summary>
    ''' Typed Object so each slot can hold either a Date or a Double, matching the date and number
    ''' kinds of the profile range fields above.
    ''' </summary>
    Private BandsHi(xlMaxStratifyBands) As Object
    Private BandsLo(xlMaxStratifyBands) As Object
    Private nBands As Integer
    Private rpp As Integer
    Private rppMaxGroups As Integer             ' multiple for group mode when count > 20000

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' disposing is False on the finalizer path, where managed objects are left alone, and
            ' components stays Nothing if no container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
