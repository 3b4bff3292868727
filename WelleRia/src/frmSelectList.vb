''' <summary>
''' Lets the user pick one entry from gSelectListArray, shown under the caption gSelectListCaption,
''' and both must be set before New runs. Done or a double-click stores the chosen text in
''' gSelectedListItem and returns OK, while Cancel leaves it empty.
''' </summary>
Friend Class frmSelectList
    Private Initializing As Boolean = True
    Private Sub cmdDone_Click(sender As System.Object, e As System.EventArgs) Handles cmdDone.Click
        If Me.lstItems.SelectedIndex < 0 Then
            jwMsgBox(aaMsg(2523, "You have not selected anything", False), True)
            Return
        End If

        gSelectedListItem = Me.lstItems.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub lstItems_DoubleClick(sender As Object, e As System.EventArgs) Handles lstItems.DoubleClick
        cmdDone_Click(sender, e)
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        On Error Resume Next
        adFormInitialize(Me, False)

        Me.Text = gSelectListCaption
        '.....restore last screen position
        RestoreFormPosition(Me, False)

        Dim i As Integer
        Dim iUB As Integer = UBound(gSelectListArray)

        Me.lstItems.Items.Clear()
        ' Index 0 is skipped, so an array dimensioned 0 to 3 shows three items.
        For i = 1 To iUB
            lstItems.Items.Add(gSelectListArray(i))
        Next

        lstItems.SelectedIndex = 0
        ' Cleared here so that closing without Done leaves it empty.
        gSelectedListItem = ""

        Initializing = False
    End Sub
End Class
