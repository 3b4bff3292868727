' A dialog for editing up to twelve Benford multiples that are held in the shared BenfordMultiples
' array and saved as a bar-separated setting. Initialize must run before the dialog is shown: it
' loads the setting, with a default of 5|10|25|50|100, and fills twelve boxes from array slots 1
' to 12. Done writes every box back, moves the nonzero values to the front, sets nBenfordMultiples
' and saves the list in the same format.
Option Strict Off
Option Explicit On

Public Class frmBenfordMultiples
	Private Const SettingsType As String = "frmBenfordMultiples"

	Private Initializing As Boolean = True

	Public Function Initialize() As Boolean
		' On failure this returns False before any setting is read, so the boxes stay empty.
		If Not modForms.adFormInitialize(Me, False) Then
			Initialize = False
			Exit Function
		End If

		Dim Multiples As String

		PositionForm(Me, 0)
		Multiples = xlaGetSetting("Settings", "BenfordMultiples", "5|10|25|50|100", False)
		' The boxes below read BenfordMultiples, so this parse has to come first.
		Call modBenford.SetBenfordMultiples(Multiples)


		TxtN1.Text = BenfordMultiples(1)
		TxtN2.Text = BenfordMultiples(2)
		TxtN3.Text = BenfordMultiples(3)
		TxtN4.Text = BenfordMultiples(4)
		TxtN5.Text = BenfordMultiples(5)

		txtN6.Text = BenfordMultiples(6)
		txtN7.Text = BenfordMultiples(7)
		txtN8.Text = BenfordMultiples(8)
		txtN9.Text = BenfordMultiples(9)
		txtN10.Text = BenfordMultiples(10)

		txtN11.Text = BenfordMultiples(11)
		txtN12.Text = BenfordMultiples(12)

		Initializing = False
		Return True
	End Function

	Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
	 Handles MyBase.FormClosing
		Call modForms.adFormDispose(Me, False)

	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        Dim i As Integer
        Dim Multiple As Integer

        ' The count is reset first, so it stays 0 if the user has entered no multiples.
        nBenfordMultiples = 0
        Multiple = 0
        ' Multiple only decides whether the warning is shown; the slots themselves are filled
        ' below.
        If jwVal(TxtN1.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(TxtN2.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(TxtN3.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(TxtN4.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(TxtN5.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN6.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN7.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN8.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN9.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN10.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN11.Text) <> 0 Then Multiple = Multiple + 1
        If jwVal(txtN12.Text) <> 0 Then Multiple = Multiple + 1

        ' CInt rounds fractional entries, for example 7.6 becomes 8.
        BenfordMultiples(1) = CInt(jwVal(TxtN1.Text))
        BenfordMultiples(2) = CInt(jwVal(TxtN2.Text))
        BenfordMultiples(3) = CInt(jwVal(TxtN3.Text))
        BenfordMultiples(4) = CInt(jwVal(TxtN4.Text))
        BenfordMultiples(5) = CInt(jwVal(TxtN5.Text))
        BenfordMultiples(6) = CInt(jwVal(txtN6.Text))
        BenfordMultiples(7) = CInt(jwVal(txtN7.Text))
        BenfordMultiples(8) = CInt(jwVal(txtN8.Text))
        BenfordMultiples(9) = CInt(jwVal(txtN9.Text))
        BenfordMultiples(10) = CInt(jwVal(txtN10.Text))
        BenfordMultiples(11) = CInt(jwVal(txtN11.Text))
        BenfordMultiples(12) = CInt(jwVal(txtN12.Text))

        ' With no multiples entered, the dialog stays open, but the array already holds the zeros.
        If Multiple = 0 Then
            jwMsgBox(aaMsg(1944, "You have not entered any multiples", False), True)
        Else
            Dim s As String
            s = ""
            Dim j As Integer
            j = 0
            ' Nonzero entries are moved to the front, keeping their order, and the slots they leave
            ' are cleared.
            For i = 1 To 12
                If BenfordMultiples(i) <> 0 Then
                    j = j + 1
                    BenfordMultiples(j) = BenfordMultiples(i)
                    ' The i > j test keeps a value that is already in place. For 0, 10, 0, 25: 10
                    ' moves to slot 1 and slot 2 is cleared, then 25 moves to slot 2 and slot 4 is
                    ' cleared, giving j = 2.
                    If i > j Then BenfordMultiples(i) = 0
                End If
            Next
            nBenfordMultiples = j
            ' A bar is placed only between values, so 10 and 25 are saved as "10|25", the format
            ' Initialize reads.
            For i = 1 To nBenfordMultiples
                s = s & CStr(BenfordMultiples(i))
                If i < nBenfordMultiples Then
                    s = s & "|"
                End If
            Next
            Call xlaSaveSetting("Settings", "BenfordMultiples", s)
            ' OK is returned only after the list has been saved.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		Call modHelpUtils.DisplayHelpTopic("")
	End Sub

End Class
