Friend Class frmStatus

    'declarations
    Public bOKDOne As Boolean = False
    Public bCancel As Boolean = False
    Public dStartTime As Date
    Public ParentWindow As Integer 'hwnd for parent window
    Public bMarquee As Boolean = False      '' Marquee style assigned

    Public Sub New()
        MyBase.New()

        '' This call is required by the Windows Form Designer.
        InitializeComponent()

        '' prints out a debug instance
        DebugPrint("Loading frmStatus")

        '' The next line processes resources for the form but should not include static text.
        LoadFormResources(Me)

        '' The next line centers the form on the screen.
        PositionForm(Me, 0)

        '' Changes the form icon to the App's icon
        SetWhiteLabelIcon(Me)

        '' initialization
        lblStatus1.Text = ""
        lblStatus2.Text = ""
        lblElapsed.Text = ""
        bCancel = False
        '' Add any initialization after the InitializeComponent() call.

    End Sub

    '' The macro object's FormLoad calls this before it shows the form; New has set it up.
    Public Function Initialize() As Boolean
        Return True
    End Function

    Private Sub frmStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clears formStatus and the progress delegate whenever the form closes.
        formStatus = Nothing
        _UpdateStatusProgressDelegate = Nothing
        DebugPrint("frmStatus_FormClosing")
    End Sub

    Public Sub ResetTimer()
        ' dStartTime is only set here.
        dStartTime = Now
    End Sub

    '' Subroutine to activate Marquee bar
    Public Sub EnableMarquee()
        '' If Marquee method is active then configure the Timer1 Interval
        '' This enables you to make the marquee slower or faster
        Timer1.Interval = 200

        '' Configure the Value Field
        Dim MarqueeInterval As Integer = 3000
        ' 3000 / 200 gives 15 steps per cycle, so Maximum becomes 15.
        Dim MStep As Integer = CInt(MarqueeInterval / Timer1.Interval)

        '' Set the numbers necessary for the marquee bar to run
        pBar.Minimum = 0
        pBar.Maximum = MStep
        pBar.Step = 1

        '' Assign Marquee style to pBar
        pBar.Style = ProgressBarStyle.Marquee
        bMarquee = True

        '' Reactivate the timer
        Timer1.Enabled = True
    End Sub

    '' Sub routine to reverse the marquee declaration
    Public Sub DisableMarquee()
        ' Restores the 0 to 100 continuous range that UpdateStatusPC expects.
        Timer1.Enabled = False
        pBar.Style = ProgressBarStyle.Continuous
        pBar.Minimum = 0
        pBar.Maximum = 100
        pBar.Step = 10
        bMarquee = False
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' OK closes the form, which raises FormClosing and clears the shared references.
        bOKDOne = True
        bCancel = False
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Cancel only hides the form, so FormClosing is not raised and the form and bCancel stay
        ' readable by the caller.
        bCancel = True
        Me.Hide()
    End Sub

    Public Sub UpdateStatusPC(ByVal pc As Integer)

        ' Percent updates are ignored while the marquee runs; call DisableMarquee first.
        If bMarquee Then Return      '' If marquee is active exit the sub

        ' Any error from setting the bar is swallowed, so a progress update never throws to the
        ' caller.
        Try
            If pc < 0 Then
                pBar.Maximum = 100
                pBar.Value = 0
            ElseIf pc > 100 Then
                pBar.Maximum = 100
                pBar.Value = 100
            ElseIf pc = 0 Then
                pBar.Maximum = 10
                pBar.Value = 0
            Else
                pBar.Value = 10
                ' Value is pinned at 10 and Maximum scaled so 10/Maximum equals pc percent; for
                ' example, pc=25 gives Maximum 40 and pc=3 gives 333. For pc in 1..100 Maximum is
                ' never below 10.
                pBar.Maximum = CInt(10 / (pc / 100))
            End If
            If Not pBar.Visible Then pBar.Visible = True
            pBar.Update()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '' Update Status bar according to the value of the Timer1 property
        If bMarquee Then
            pBar.PerformStep()
            pBar.Update()
        End If
    End Sub

End Class
