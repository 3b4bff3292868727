Option Explicit On

Friend Class frmMsgBox

    Public Sub New()
        MyBase.New()
        '' This call is required by the Windows Form Designer.
        InitializeComponent()

        'The next line processes resources for the form but should not include static text.

        'nothing is translated yet on this form
        LoadFormResources(Me)

        '' The next line centers the form on the screen.
        PositionForm(Me, 0)

        ' Title and prompt are read from sMsgBoxTitle and sMsgBoxPrompt during construction, so
        ' set both before creating the form.
        Text = sMsgBoxTitle
        Label1.Text = sMsgBoxPrompt
        DebugPrint("jwMsgBox: " & sMsgBoxPrompt)
        modForms.AlwaysOnTop(Me, True)

        '' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
