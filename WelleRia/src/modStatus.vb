''' <summary>
''' The progress window of long commands: StatusInit opens it, UpdateStatus and UpdateStatusPC
''' show what is being done, bStatusCancel tells whether the user pressed Cancel, and StatusDone
''' closes it. There is one window at a time, formStatus, which frmStatus clears when it closes.
''' </summary>
Module modStatus
    Public formStatus As frmStatus = Nothing
    ''' <summary>
    ''' The StatusFrequency setting, read once by xlaStatusFrequency.
    ''' </summary>
    Public gStatusFrequency As Integer = 0

    Public Delegate Sub UpdateStatusProgressDelegate(ByVal pc As Integer)
    ''' <summary>
    ''' Moves the bar on the window's own thread when progress comes from another one (a
    ''' download). Set with the window; frmStatus clears it when it closes.
    ''' </summary>
    Public _UpdateStatusProgressDelegate As UpdateStatusProgressDelegate = Nothing

    ''' <summary>
    ''' Opens the window with Cancel in place of OK and starts its clock. A window already open
    ''' is kept, with its clock and its Cancel. With bShow False it appears at the first update.
    ''' </summary>
    Public Sub StatusInit(Optional ByVal bShow As Boolean = True)
        If formStatus Is Nothing Then
            formStatus = New frmStatus
            formStatus.ResetTimer()
            formStatus.cmdOK.Visible = False
            formStatus.cmdCancel.Location = formStatus.cmdOK.Location
            formStatus.cmdCancel.Visible = True
            _UpdateStatusProgressDelegate = AddressOf UpdateStatusProgressBar
        End If
        If bShow Then UpdateStatus("", "", -1)
    End Sub

    ''' <summary>
    ''' An empty sStatus1 keeps the first line; sStatus2 always replaces the second. pc is the
    ''' percent done, below 0 (the default) for none. A window the user cancelled stays hidden.
    ''' </summary>
    Public Sub UpdateStatus(ByVal sStatus1 As String, ByVal sStatus2 As String, Optional ByVal pc As Integer = -1)
        If formStatus Is Nothing Then StatusInit(False)
        With formStatus
            If sStatus1 <> "" Then .lblStatus1.Text = sStatus1
            .lblStatus2.Text = sStatus2
            .UpdateStatusPC(pc)
            If Not .Visible And Not .bCancel Then .Show()
            .Refresh()
        End With
        adDoEvents()
    End Sub

    ''' <summary>
    ''' Shows "n of nTotal" and sSuffix under sStatus, with the bar at n / nTotal. A negative n
    ''' or no total shows sStatus and sSuffix with an empty bar.
    ''' </summary>
    Public Sub UpdateStatusPC(ByVal sStatus As String, ByVal n As Long, ByVal nTotal As Long, Optional ByVal sSuffix As String = "")
        If n < 0 Or nTotal <= 0 Then
            UpdateStatus(sStatus, sSuffix, -1)
        Else
            UpdateStatus(sStatus, Format(n, xlLocaleFormat("#,##0")) & aaMsg(2079, " of ", False) & Format(nTotal, xlLocaleFormat("#,##0")) & sSuffix, PercentCompleteValue(n, nTotal))
        End If
    End Sub

    ''' <summary>
    ''' UpdateStatus plus the time since StatusInit on the window's last line.
    ''' </summary>
    Public Sub StatusUpdateElapsed(ByVal sStatus1 As String, ByVal sStatus2 As String, ByVal pc As Integer)
        UpdateStatus(sStatus1, sStatus2, pc)
        formStatus.lblElapsed.Text = aaMsg(-1, "Elapsed Time: ", False) & (Now - formStatus.dStartTime).ToString("hh\:mm\:ss")
    End Sub

    ''' <summary>
    ''' Moves the bar only; safe to call from another thread.
    ''' </summary>
    Public Sub UpdateStatusProgressBar(ByVal pc As Integer)
        Dim frm As frmStatus = formStatus
        If frm Is Nothing Then Exit Sub
        If frm.InvokeRequired Then
            If _UpdateStatusProgressDelegate IsNot Nothing Then frm.BeginInvoke(_UpdateStatusProgressDelegate, pc)
        Else
            frm.UpdateStatusPC(pc)
        End If
    End Sub

    ''' <summary>
    ''' Whole percent of n in nTotal, 0 when there is no total.
    ''' </summary>
    Public Function PercentCompleteValue(ByVal n As Double, ByVal nTotal As Double) As Integer
        If nTotal <= 0 Then Return 0
        Return CInt(Int(100 * n / nTotal))
    End Function

    ''' <summary>
    ''' True once the user pressed Cancel. Lets the window handle its clicks first.
    ''' </summary>
    Public Function bStatusCancel() As Boolean
        If formStatus Is Nothing Then Return False
        adDoEvents()
        Return formStatus IsNot Nothing AndAlso formStatus.bCancel
    End Function

    Public Sub StatusDone()
        If formStatus Is Nothing Then Exit Sub
        formStatus.Close()
        formStatus = Nothing
        _UpdateStatusProgressDelegate = Nothing
    End Sub
End Module
