Option Explicit On

''' <summary>
''' The globals through which the list, group, criteria and find dialogs hand over their answers,
''' and small shared constants.
''' </summary>
Module modLists

    Public Const sSTR_EMPTY As String = ""

    ''' <summary>
    ''' The group columns picked with SelectGroupColumns.
    ''' </summary>
    Public gSelectedKeys As New clsSortColumns

    ''' <summary>
    ''' frmSelectList lists elements 1 on of gSelectListArray under gSelectListCaption and returns
    ''' the item picked in gSelectedListItem ("" when cancelled).
    ''' </summary>
    Public gSelectListArray As Object
    Public gSelectListCaption As String = ""
    Public gSelectedListItem As String = ""

    ''' <summary>
    ''' The expression built in frmBuildCriteria, "" when cancelled.
    ''' </summary>
    Public gBuilderExpression As String = ""
    Public gBuilderUseTableNomenclature As Boolean

    ''' <summary>
    ''' The answer of frmFindWorkbooksConfirm: -1 cancel, 0 skip cell, 1 replace, 2 replace all,
    ''' 3 skip sheet, 4 skip book, with the replacement text.
    ''' </summary>
    Public FindReplaceConfirmStatus As Integer
    Public FindReplaceText As String = ""

    ''' <summary>
    ''' Quick statistics are shown for a selection of at most this many rows.
    ''' </summary>
    Public gMaxRowsForQuickStats As Integer = 1000

    ''' <summary>
    ''' What FillFixed writes: text, numbers or dates.
    ''' </summary>
    Public Enum xlaFillCells
        [String] = xlaText
        Number = xlaNumber
        DateTime = xlaDate
    End Enum

    ''' <summary>
    ''' Toolbar positions, with the values of Office's bar positions.
    ''' </summary>
    Public Enum xlView
        msoBarLeft = 0
        msoBarTop = 1
        msoBarRight = 2
        msoBarBottom = 3
        msoBarFloating = 4
    End Enum

    ''' <summary>
    ''' Lets the user pick up to three group columns of oSchema into gSelectedKeys. The parent form's
    ''' group combo boxes and sort buttons are copied into the dialog and back.
    ''' </summary>
    Public Function SelectGroupColumns(ByVal oParent As System.Windows.Forms.Form, ByVal oSchema As clsWorksheetSchema) As Boolean
        Return SelectGroupColumnsEX(oSchema, Nothing, oParent)
    End Function

    ''' <summary>
    ''' Lets the user pick the group columns of oSchema into oKeys (gSelectedKeys when Nothing).
    ''' Returns False when cancelled.
    ''' </summary>
    Public Function SelectGroupColumnsEX(ByVal oSchema As clsWorksheetSchema, ByVal oKeys As clsSortColumns, Optional ByVal oParent As System.Windows.Forms.Form = Nothing) As Boolean
        Dim frm As New frmSelectGroupColumns
        Return frm.Initialize(oParent, oSchema, oKeys) AndAlso frm.ShowDialog() = System.Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' Logs the message, then shows it, titled with the add-in's name unless a title is given.
    ''' </summary>
    Public Function MsgBoxDebugPrint(ByVal sPrompt As String, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = Nothing) As MsgBoxResult
        DebugPrint("MsgBox: " & sPrompt)
        If Title Is Nothing Then Title = GetWhiteLabelAppName()
        Return MsgBox(sPrompt, Buttons, Title)
    End Function

End Module
