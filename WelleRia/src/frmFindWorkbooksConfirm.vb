' A confirmation dialog records which button the user pressed into the shared
' FindReplaceConfirmStatus and FindReplaceText and then closes. Each button sets a status code: -1
' cancel, 0 skip, 1 replace, 2 replace all, 3 skip sheet, 4 skip book.
Option Explicit On
Option Strict Off

Public Class frmFindWorkbooksConfirm
    Private Const SettingsType = "frmFindWorkbooksConfirm"
    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns False and leaves Initializing set to True when adFormInitialize fails.
    ''' </summary>
    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, False) Then Return False
        Initializing = False
        Return True
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel is the only button that returns DialogResult.Cancel; every other choice returns
        ' OK, so callers must read the status to tell them apart.
        FindReplaceConfirmStatus = -1
        FindReplaceText = ""
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplace.Click
        FindReplaceConfirmStatus = 1
        ' Only the two replace buttons pass on the destination text; all skip choices and cancel
        ' clear it.
        FindReplaceText = Me.txtDestination.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReplaceAll.Click
        FindReplaceConfirmStatus = 2
        FindReplaceText = Me.txtDestination.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSkip.Click
        FindReplaceConfirmStatus = 0
        FindReplaceText = ""
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSkipSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSkipSheet.Click
        FindReplaceConfirmStatus = 3
        FindReplaceText = ""
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSkipBook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSkipBook.Click
        FindReplaceConfirmStatus = 4
        FindReplaceText = ""
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
