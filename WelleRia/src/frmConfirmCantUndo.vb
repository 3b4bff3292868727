''' <summary>
''' Asks the user to confirm an action that cannot be undone, reporting the answer through shared
''' flags. Load resets bConfirmCantUndoResult to False, and only the confirm button sets it True.
''' Both buttons first store the inverse of the disable checkbox in bConfirmCantUndo, so a cancelled
''' dialog still records whether to keep asking.
''' </summary>
Friend Class frmConfirmCantUndo
    Private Const SettingsType As String = "frmConfirmCantUndo"
    Private Initializing As Boolean = True

    Private Sub cmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirm.Click
        bConfirmCantUndoResult = True
        UpdateSettings()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub UpdateSettings()
        bConfirmCantUndo = Not chkDisableConfirm.Checked
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        UpdateSettings()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub frmConfirmCantUndo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        bConfirmCantUndoResult = False
        LoadFormResources(Me)
        PositionForm(Me, 0)
    End Sub
End Class
