Friend Class frmSelectionNavigator

    ' ************************************************************************************************
    ' frmSelectionNavigator shows the current selection: its top row, left column, number of rows
    ' and number of columns. While bSelectionNavigatorOpen is set, xlUpdateSelectionNavigatorRange
    ' refreshes the boxes on every SheetSelectionChange. xlAddinDispatch opens and closes it, and its
    ' open state is what the ribbon checkbox shows.
    ' ************************************************************************************************

    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, False) Then Return False
        RestoreFormPosition(Me, False)
        Return True
    End Function

    ''' <summary>
    ''' xlAddinDispatch sets bSelectionNavigatorOpen only after Initialize, so the first fill waits
    ''' until the form is shown. A selection that is not a range (a chart, a shape) leaves the boxes
    ''' empty.
    ''' </summary>
    Private Sub frmSelectionNavigator_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        On Error Resume Next
        xlUpdateSelectionNavigatorRange(AddinModule.ExcelApp.Selection)
    End Sub

    Private Sub frmSelectionNavigator_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me, False)
        ' The flag is cleared before the ribbon refresh, so the checkbox reads the closed state.
        bSelectionNavigatorOpen = False
        oResources.UpdateCheckboxMenus()
        oAddin.InvalidateRibbonControl("adSelectionNavigatorCheckbox")
    End Sub

End Class
