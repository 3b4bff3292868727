' Confirms a double-click sort on a column named by the caller and persists two related settings.
' The constructor stores the name. Load puts it into the message and sets each checkbox as the
' inverse of its stored setting. Either button writes both checkboxes back. Only confirming with
' sorting left enabled raises bSortClickConfirmDialog.
Imports WelleRia.modRegistryUtils
Imports WelleRia.modExcelUtils
Imports WelleRia.modForms
Imports Microsoft.VisualBasic.Strings
Friend Class frmDoubleClickSortsConfirm
    Friend colName As String
    Public Sub New(ByVal cName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Must be set before Load runs, since Load substitutes it into the message.
        colName = cName

    End Sub

    Private Sub frmDoubleClickSortsConfirm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Reset first so that closing by any route other than confirm leaves the flag False.
        bSortClickConfirmDialog = False

        modForms.LoadFormResources(Me)

        lblConfirmMessage.Text = Replace(lblConfirmMessage.Text, "%%1", colName)

        PositionForm(Me, 0)

        ' A missing setting reads as True, so the box starts unchecked.
        If xlaGetSettingChecked("Settings", "DoubleClickSorts", True) Then
            chkDisableSort.Checked = False
        Else
            chkDisableSort.Checked = True

        End If

        If xlaGetSettingChecked("Settings", "DoubleClickSortsConfirm", True) Then
            chkDisableConfirm.Checked = False
        Else
            chkDisableConfirm.Checked = True

        End If

    End Sub

    Private Sub cmdConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfirm.Click
        UpdateSettings()
        ' With sorting disabled, confirming saves the settings but leaves the flag False.
        If Not (chkDisableSort.Checked) Then
            bSortClickConfirmDialog = True
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub UpdateSettings()
        If chkDisableSort.Checked Then
            xlaSaveSettingChecked("Settings", "DoubleClickSorts", False)
        Else
            xlaSaveSettingChecked("Settings", "DoubleClickSorts", True)
        End If

        If chkDisableConfirm.Checked Then
            xlaSaveSettingChecked("Settings", "DoubleClickSortsConfirm", False)
        Else
            xlaSaveSettingChecked("Settings", "DoubleClickSortsConfirm", True)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancelling still persists any checkbox changes.
        UpdateSettings()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
