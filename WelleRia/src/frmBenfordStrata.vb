' Edits up to six Benford strata bands, each a low and a high limit. Initialize loads a
' pipe-separated list of twelve limits from settings, passes it to SetBenfordStrataBands, and
' shows the shared BenfordStrataBands entries 1 to 12 in the text boxes. cmdDone_Click reads the
' boxes back in pairs and validates them. It then refills the shared array and band count, and
' saves the list before closing with OK.
Option Strict Off
Option Explicit On
Public Class frmBenfordStrata
    'Private variable to prevent event cascading during initialisation
    Private Initializing As Boolean = True

  Private Const SettingsType As String = "frmBenfordStrata"
  Public Function Initialize() As Boolean
    'Initializes form properties: location, icon, fonts, etc.
    '
    If Not adFormInitialize(Me, False) Then Return False
    Dim vList As String

    Dim F As Form
    F = Me
    PositionForm(F, 0)


    ' The default holds six contiguous bands, each low equal to the previous high, with outer
    ' limits of plus and minus 9999999999.
    vList = xlaGetSetting("Settings", "BenfordStrata", "-9999999999|0|0|100|100|500|500|1000|1000|5000|5000|9999999999", False)

    SetBenfordStrataBands(vList)

    txtB1Low.Text = BenfordStrataBands(1)
    txtB1High.Text = BenfordStrataBands(2)
    txtB2Low.Text = BenfordStrataBands(3)
    txtB2High.Text = BenfordStrataBands(4)
    txtB3Low.Text = BenfordStrataBands(5)
    txtB3High.Text = BenfordStrataBands(6)
    txtB4Low.Text = BenfordStrataBands(7)
    txtB4High.Text = BenfordStrataBands(8)
    txtB5Low.Text = BenfordStrataBands(9)
    txtB5High.Text = BenfordStrataBands(10)
    txtB6Low.Text = BenfordStrataBands(11)
    txtB6High.Text = BenfordStrataBands(12)

    Initializing = False

    Initialize = True
  End Function

    ''' <summary>
    ''' Every close (Done, Cancel or the window button) passes through adFormDispose.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, False)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click

        Dim vList As String = ""
        Dim i As Integer

        ' The shared count and limits are cleared first, so a rejected entry leaves them reset
        ' rather than holding the previous bands.
        nBenfordStrataBands = 0

        For i = 1 To 12
            BenfordStrataBands(i) = 0
        Next i

        'If only one of the two boxes has been filled in then
        'fill the other with the default values.

        If txtB1Low.Text = "" And txtB1High.Text <> "" Then
            txtB1Low.Text = "-9999999999"
        End If

        If txtB6High.Text = "" And txtB6Low.Text <> "" Then
            txtB6High.Text = "9999999999"
        End If

        Dim values(12) As String
        values(0) = txtB1Low.Text
        values(1) = txtB1High.Text
        values(2) = txtB2Low.Text
        values(3) = txtB2High.Text
        values(4) = txtB3Low.Text
        values(5) = txtB3High.Text
        values(6) = txtB4Low.Text
        values(7) = txtB4High.Text
        values(8) = txtB5Low.Text
        values(9) = txtB5High.Text
        values(10) = txtB6Low.Text
        values(11) = txtB6High.Text

        ' i advances by two each pass (the loop step plus the increment below), so it is always a
        ' band's low index: 0, 2, 4, 6, 8, 10.
        For i = 0 To 11

            ' A blank low ends reading and keeps the bands gathered so far; filling only bands 1
            ' to 3 gives a count of 3.
            If values(i) = "" Then GoTo ExitSub

            'Check that the value is in ascending order
            If Val(values(i)) > Val(values(i + 1)) Then
                ' Raised when a band's low exceeds its own high, such as 100 to 50.
                jwMsgBox(aaMsg(2962, "Value must be entered in ascending order", False), True)
                Exit Sub
            ElseIf ((i > 0) AndAlso (Val(values(i)) <> Val(values(i - 1)))) Then
                jwMsgBox(aaMsg(2963, "Values must equal the upper limit in the previous band", False) & " (" & values(i) & " " & Val(values(i - 1)) & ")",
                         True)
                Exit Sub
            End If

            vList = vList & values(i) & "|" & values(i + 1)
            ' The separator is skipped only after the sixth band (i = 10), so a full list has
            ' twelve values and no trailing pipe.
            If i < 10 Then vList = vList & "|"

            BenfordStrataBands(i + 1) = values(i)
            BenfordStrataBands(i + 2) = values(i + 1)
            nBenfordStrataBands = nBenfordStrataBands + 1

            i = i + 1      'Process values in pairs

        Next i

ExitSub:

        ' Fewer than two bands, including a blank first low, blocks saving and keeps the form
        ' open.
        If nBenfordStrataBands < 2 Then
            jwMsgBox(aaMsg(2964, "You must specify at least two bands", False), True)
            Exit Sub
        End If

        xlaSaveSetting("Settings", "BenfordStrata", vList)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        DisplayHelpTopic("")
    End Sub

End Class
