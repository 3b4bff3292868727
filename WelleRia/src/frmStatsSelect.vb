''' <summary>
''' Lets the user choose which statistics are selected, using a checked list built from clsStats
''' names and the values saved under a suffix. Initialize must run first: it fills the list and
''' stores the suffix, which Done later uses to reload the saved values, overwrite them from the
''' checks and save them again. Done refuses to close when nothing is checked, while Cancel closes
''' without saving. Check All and Check None set every item and then select the first row.
''' </summary>
Friend Class frmStatsSelect
    Const SettingsType As String = "frmStatsSelect"
    Private mySuffix As String
    Private Initializing As Boolean = True

    Public Function Initialize(ByVal Suffix As String) As Boolean

        Dim StatsValues
        Dim Names
        Dim iStat As Integer

        'Standard initialization - mandatory
        If adFormInitialize(Me, False) = False Then
            Return False
        End If

        Dim cStats As New WelleRia.clsStats

        'Get the statistics settings
        StatsValues = cStats.RestoreSelectedValues(Suffix)
        mySuffix = Suffix
        Names = cStats.Names

        lstStats.Items.Clear()
        ' Names(0) holds the count and the names start at 1, and StatsValues uses the same 1-based
        ' slots. For example, Names(0)=3 fills list rows 0 to 2 from slots 1 to 3.
        For iStat = 1 To Names(0)
            lstStats.Items.Add(Names(iStat))
            lstStats.SetItemChecked(lstStats.Items.Count - 1, CBool(StatsValues(iStat)))
        Next iStat

        Initializing = False

        Return True

    End Function
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        Dim ListIndex As Integer
        Dim StatsValues

        If lstStats.CheckedItems.Count = 0 Then
            jwMsgBox(aaMsg(2523, "You have not selected anything", False), MsgBoxStyle.Exclamation)
            Return
        End If

        Dim cStats As New WelleRia.clsStats

        'Set the new values
        StatsValues = cStats.RestoreSelectedValues(mySuffix)

        For ListIndex = 1 To lstStats.Items.Count
            ' List rows are 0-based while the array slots are 1-based, so row 0 goes to slot 1.
            StatsValues(ListIndex) = lstStats.GetItemChecked(ListIndex - 1)
        Next ListIndex

        'Save the settings
        cStats.SaveSelectedValues(StatsValues, mySuffix)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ShowSettingsMenu(Me, SettingsType)

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click

        DisplayHelpTopic("")

    End Sub

    Private Sub cmdCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckAll.Click

        Dim iCheck As Integer

        ' The counter runs from 1 and each row index is counter minus one.
        For iCheck = 1 To lstStats.Items.Count
            lstStats.SetItemChecked(iCheck - 1, True)
        Next iCheck
        lstStats.SelectedIndex = 0

    End Sub

    Private Sub cmdCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckNone.Click

        Dim iCheck As Integer

        For iCheck = 1 To lstStats.Items.Count
            lstStats.SetItemChecked(iCheck - 1, False)
        Next iCheck
        lstStats.SelectedIndex = 0

    End Sub

End Class
