' Computes an attribute-sampling sample size from an expected error rate, a tolerable rate and a
' beta risk. It then tabulates, for each possible error count, the beta risk at the tolerable rate
' and an upper error limit. Initialize must run first: it fills the risk list, restores the saved
' inputs and labels the grid. cmdDone_Click validates input through GetParms, finds the size with
' xlBinomialSampleSize, fills the grid through SetResults, hands the size to the parent form and
' saves the inputs, and all binomial work goes through xlBinomial, which calls Excel's BINOMDIST.
' Editing a rate or the risk clears the results through ClearResults, while editing the sample
' size itself rebuilds the table for that size, and the bCalc flag keeps the program's own write
' to that box from triggering the rebuild.
Imports Excel = Microsoft.Office.Interop.Excel

Friend Class frmSampleSize
    Inherits System.Windows.Forms.Form
    Const SettingsType As String = "Random Sample Size"

    ''' <summary>
    ''' Late-bound owner form; cmdDone_Click writes the result into its txtNoItems box, so whatever
    ''' is passed to Initialize must expose that member at run time.
    ''' </summary>
    Public parent_Form As Object
    ''' <summary>
    ''' Beta risk as a whole percent, 1 to 20, set from the combo index plus one; it is divided by
    ''' 100 wherever a probability is needed.
    ''' </summary>
    Public Risk As Integer

    ''' <summary>
    ''' True only while cmdDone_Click writes the computed size, so txtSampleSize_TextChanged ignores
    ''' that write instead of rebuilding the table a second time.
    ''' </summary>
    Private bCalc As Boolean
    ''' <summary>
    ''' Candidate upper error limits filled by InitUELs, from index 1 at 0.25 down to index 250 at
    ''' 0.001; index 0 is not used.
    ''' </summary>
    Public UEL() As Double
    Dim toolTip1 As New System.Windows.Forms.ToolTip()

    Private Initializing As Boolean = True

    ''' <summary>
    ''' Returns False without setting anything up when adFormInitialize fails. Setting
    ''' cmbRisks.SelectedIndex and the two text boxes fires their change handlers, which set Risk
    ''' and clear the results, so the form starts with Risk defined and an empty table.
    ''' </summary>
    Public Function Initialize(ByVal pForm As Object) As Boolean
        Dim i As Integer

        If Not adFormInitialize(Me, False) Then
            Exit Function
        End If


        parent_Form = pForm

        ' Combo index i-1 shows i%, which is why Risk is the index plus one.
        For i = 1 To 20

            cmbRisks.Items.Add(i & "%")

        Next

        ' The stored RISK value is a combo index; the default index 4 shows 5%.
        cmbRisks.SelectedIndex = xlaGetSetting("Sampling", "RISK", 4, True)

        ' Each of the three columns gets Width/3.2, so together they take about 94% of the grid
        ' width.
        Grid.Cols(0).Width = CInt((Grid.Width / 3.2))
        Grid.Cols(1).Width = CInt((Grid.Width / 3.2))
        Grid.Cols(2).Width = CInt((Grid.Width / 3.2))

        Grid.Rows(0).Height = Grid.Rows(0).Height * 2

        ' Grid.Item is addressed as (row, column); row 0 holds the headers and data rows start at
        ' 1.
        Grid.Item(0, 0) = aaMsg(2782, "# of Errors", False)
        Grid.Item(0, 1) = aaMsg(2783, "Beta Risk", False)
        Grid.Item(0, 2) = aaMsg(2784, "Upper Error Limit", False)

        txtEER.Text = xlaGetSetting("Sampling", "EER", "", False)
        txtTDR.Text = xlaGetSetting("Sampling", "TDR", "", False)


        Initializing = False

        Initialize = True

    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        adFormDispose(Me, False)

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Nothing is computed or saved unless GetParms accepts both rates; on success the inputs are
    ''' written back to the settings so the next Initialize restores them.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDone.Click
        Dim EER As Double
        Dim TDR As Double
        Dim ss As Integer
        Dim s As String

        If Not GetParms(EER, TDR, True) Then

            Exit Sub

        End If

        cmdToSheet.Enabled = True

        Me.Cursor = Cursors.WaitCursor

        ' Risk/100 turns the percent into the probability the search compares against, for example
        ' 5 becomes 0.05.
        ss = xlBinomialSampleSize(Risk / 100, EER, TDR)

        ' Raising bCalc around the write makes txtSampleSize_TextChanged return at once;
        ' SetResults is then called here directly with the unformatted size.
        bCalc = True

        txtSampleSize.Text = Format(ss, xlLocaleFormat("#,##0"))

        bCalc = False

        SetResults(ss, EER, TDR)

        ' Use this later in comparison process.
        parent_Form.txtNoItems.Text = txtSampleSize.Text

        xlaSaveSetting("Sampling", "EER", txtEER.Text)
        xlaSaveSetting("Sampling", "TDR", txtTDR.Text)
        ' The index, not the shown percent, is saved, matching how Initialize reads it back.
        xlaSaveSetting("Sampling", "RISK", cmbRisks.SelectedIndex)

        If gMacroRecord Then

            ScriptEmitLine("ReDim rsSampleSize(1)")

            ' Invariant culture keeps a period as the decimal separator whatever the user's
            ' locale; with Risk 5, EER 0.01 and TDR 0.05 the line reads rsSampleSize(1) =
            ' aData.SampleSize(0.05, 0.01, 0.05).
            s = "rsSampleSize(1) = aData.SampleSize" & "(" & (Risk / 100).ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & EER.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & TDR.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"

            ScriptEmitLine(s)

        End If

        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Fills one grid row per error count from 0 to the expected count plus 5, then appends summary
    ''' rows. Column 1 is the cumulative binomial probability of at most that many errors at TDR;
    ''' column 2 is the upper error limit found by scanning the UEL table.
    ''' </summary>
    Private Sub SetResults(ByVal ss As Long, ByVal EER As Double, ByVal TDR As Double)
        Dim dOccRate As Double
        Dim dBeta As Double
        Dim i As Integer
        Dim NumDev As Integer
        Dim Reply As Integer
        Dim bShowStatus As Boolean

        ' Expected errors in the sample, pushed up by adding 0.5 before Math.Round; .NET rounds
        ' midpoints to even, so with EER 0 the 0.5 rounds to 0, and with EER 0.01 and ss 100 the
        ' 1.5 rounds to 2.
        dOccRate = System.Math.Round(EER * ss + 0.5)

        txtMaxDeviations.Text = Format(dOccRate, xlLocaleFormat("#,##0"))

        i = dOccRate + 5

        ' The progress display is used only when more than 100 rows would be built, and is
        ' refreshed every 25 rows, where the user may cancel.
        bShowStatus = i > 100

        If bShowStatus Then UpdateStatusPC(aaMsg(2959, "Processing...", False), 0, i, "")

        InitUELs()

        ' The For bound is evaluated once on entry, so reusing dOccRate inside the loop to hold a
        ' limit does not change how many rows are built.
        For NumDev = 0 To dOccRate + 5

            dBeta = xlBinomial(NumDev, ss, TDR)

            Reply = 1
            ' Scans UEL from 0.25 downward; the cumulative probability of at most NumDev errors
            ' rises as the rate falls, so the loop stops at the first rate where it reaches the
            ' beta risk.
            Do While Reply <= 250
                dOccRate = xlBinomial(NumDev, ss, UEL(Reply))

                If dOccRate >= (Risk / 100) Then
                    Exit Do
                End If
                Reply = Reply + 1
            Loop

            ' The limit kept is the previous, higher entry, the lowest listed rate whose
            ' probability stayed below the risk. If even 0.25 meets the risk the limit is 0; if no
            ' entry meets it Reply ends at 251 and the limit is UEL(250), 0.001.
            If Reply = 1 Then dOccRate = 0 Else dOccRate = UEL(Reply - 1)

            ' Rows are added only when the grid is shorter than needed, since ClearResults leaves
            ' the header and one blank row.
            If (NumDev + 1) >= Grid.Rows.Count Then Grid.Rows.Add()
            Grid.Item(NumDev + 1, 0) = NumDev
            Grid.Item(NumDev + 1, 1) = Format((dBeta * 100), "0.0000") & "%"
            Grid.Item(NumDev + 1, 2) = Format((dOccRate * 100), "0.0000") & "%"

            If bShowStatus Then
                If NumDev Mod 25 = 0 Then
                    UpdateStatusPC(aaMsg(2959, "Processing...", False), NumDev, i, "")
                    If bStatusCancel() Then Exit For
                End If
            End If

        Next NumDev

        ' After a full loop NumDev is one past the bound and equals the last data row's index, so
        ' row NumDev+1 stays blank as a separator and the summary starts at NumDev+2. Summary rows
        ' fill only columns 0 and 1.
        Grid.Rows.Add()
        Grid.Rows.Add()
        Grid.Item(NumDev + 2, 0) = aaMsg(2773, "Sample Size:", False)
        Grid.Item(NumDev + 2, 1) = ss

        Grid.Rows.Add()
        Grid.Item(NumDev + 3, 0) = aaMsg(2774, "Expected Error Rate (%):", False)
        Grid.Item(NumDev + 3, 1) = txtEER.Text & "%"

        Grid.Rows.Add()
        Grid.Item(NumDev + 4, 0) = aaMsg(2775, "Tolerable Error Rate (%):", False)
        Grid.Item(NumDev + 4, 1) = txtTDR.Text & "%"

        Grid.Rows.Add()
        Grid.Item(NumDev + 5, 0) = aaMsg(2776, "Beta Risk (%):", False)
        Grid.Item(NumDev + 5, 1) = cmbRisks.Text

        ' Moves the selection and scroll position back to the first data row.
        Grid.Row = 1
        Grid.Col = 0
        Grid.TopRow = 1
        Grid.LeftCol = 0

        If bShowStatus Then StatusDone()

    End Sub
    ''' <summary>
    ''' Reads both rates as percentages, accepts EER from 0 to 25 and TDR from 0 to 100, and only
    ''' then converts them to fractions through the ByRef parameters. When EER is out of range TDR
    ''' is not read; with bUI set, the rejected value is reported in a message box.
    ''' </summary>
    Private Function GetParms(ByRef EER As Double, ByRef TDR As Double, ByVal bUI As Boolean) As Boolean
        Dim ok As Boolean = False

        EER = jwCDbl(txtEER.Text)
        If EER < 0 Or EER > 25 Then
            If bUI Then MsgBoxDebugPrint(aaMsg(2777, "Invalid expected error rate (must be >= 0 and <= 25%)", False), 16, Nothing)
        Else
            TDR = jwCDbl(txtTDR.Text)
            If TDR < 0 Or TDR > 100 Then
                If bUI Then MsgBoxDebugPrint(aaMsg(2778, "Invalid tolerable deviation rate (must be >= 0%)", False), 16, Nothing)
            Else
                EER = EER / 100
                TDR = TDR / 100
                ok = True
            End If
        End If

        GetParms = ok

    End Function

    ''' <summary>
    ''' Rebuilds UEL on every call with ReDim, discarding earlier contents; the 250 entries step
    ''' down by 0.001, so UEL(k) is 0.251 - 0.001*k, for example UEL(51) is 0.2.
    ''' </summary>
    Sub InitUELs()
        Dim i As Integer
        ReDim UEL(250)

        i = 1

        UEL(i) = 0.25
        i = i + 1
        UEL(i) = 0.249
        i = i + 1
        UEL(i) = 0.248
        i = i + 1
        UEL(i) = 0.247
        i = i + 1
        UEL(i) = 0.246
        i = i + 1
        UEL(i) = 0.245
        i = i + 1
        UEL(i) = 0.244
        i = i + 1
        UEL(i) = 0.243
        i = i + 1
        UEL(i) = 0.242
        i = i + 1
        UEL(i) = 0.241
        i = i + 1
        UEL(i) = 0.24
        i = i + 1
        UEL(i) = 0.239
        i = i + 1
        UEL(i) = 0.238
        i = i + 1
        UEL(i) = 0.237
        i = i + 1
        UEL(i) = 0.236
        i = i + 1
        UEL(i) = 0.235
        i = i + 1
        UEL(i) = 0.234
        i = i + 1
        UEL(i) = 0.233
        i = i + 1
        UEL(i) = 0.232
        i = i + 1
        UEL(i) = 0.231
        i = i + 1
        UEL(i) = 0.23
        i = i + 1
        UEL(i) = 0.229
        i = i + 1
        UEL(i) = 0.228
        i = i + 1
        UEL(i) = 0.227
        i = i + 1
        UEL(i) = 0.226
        i = i + 1
        UEL(i) = 0.225
        i = i + 1
        UEL(i) = 0.224
        i = i + 1
        UEL(i) = 0.223
        i = i + 1
        UEL(i) = 0.222
        i = i + 1
        UEL(i) = 0.221
        i = i + 1
        UEL(i) = 0.22
        i = i + 1
        UEL(i) = 0.219
        i = i + 1
        UEL(i) = 0.218
        i = i + 1
        UEL(i) = 0.217
        i = i + 1
        UEL(i) = 0.216
        i = i + 1
        UEL(i) = 0.215
        i = i + 1
        UEL(i) = 0.214
        i = i + 1
        UEL(i) = 0.213
        i = i + 1
        UEL(i) = 0.212
        i = i + 1
        UEL(i) = 0.211
        i = i + 1
        UEL(i) = 0.21
        i = i + 1
        UEL(i) = 0.209
        i = i + 1
        UEL(i) = 0.208
        i = i + 1
        UEL(i) = 0.207
        i = i + 1
        UEL(i) = 0.206
        i = i + 1
        UEL(i) = 0.205
        i = i + 1
        UEL(i) = 0.204
        i = i + 1
        UEL(i) = 0.203
        i = i + 1
        UEL(i) = 0.202
        i = i + 1
        UEL(i) = 0.201
        i = i + 1
        UEL(i) = 0.2
        i = i + 1
        UEL(i) = 0.199
        i = i + 1
        UEL(i) = 0.198
        i = i + 1
        UEL(i) = 0.197
        i = i + 1
        UEL(i) = 0.196
        i = i + 1
        UEL(i) = 0.195
        i = i + 1
        UEL(i) = 0.194
        i = i + 1
        UEL(i) = 0.193
        i = i + 1
        UEL(i) = 0.192
        i = i + 1
        UEL(i) = 0.191
        i = i + 1
        UEL(i) = 0.19
        i = i + 1
        UEL(i) = 0.189
        i = i + 1
        UEL(i) = 0.188
        i = i + 1
        UEL(i) = 0.187
        i = i + 1
        UEL(i) = 0.186
        i = i + 1
        UEL(i) = 0.185
        i = i + 1
        UEL(i) = 0.184
        i = i + 1
        UEL(i) = 0.183
        i = i + 1
        UEL(i) = 0.182
        i = i + 1
        UEL(i) = 0.181
        i = i + 1
        UEL(i) = 0.18
        i = i + 1
        UEL(i) = 0.179
        i = i + 1
        UEL(i) = 0.178
        i = i + 1
        UEL(i) = 0.177
        i = i + 1
        UEL(i) = 0.176
        i = i + 1
        UEL(i) = 0.175
        i = i + 1
        UEL(i) = 0.174
        i = i + 1
        UEL(i) = 0.173
        i = i + 1
        UEL(i) = 0.172
        i = i + 1
        UEL(i) = 0.171
        i = i + 1
        UEL(i) = 0.17
        i = i + 1
        UEL(i) = 0.169
        i = i + 1
        UEL(i) = 0.168
        i = i + 1
        UEL(i) = 0.167
        i = i + 1
        UEL(i) = 0.166
        i = i + 1
        UEL(i) = 0.165
        i = i + 1
        UEL(i) = 0.164
        i = i + 1
        UEL(i) = 0.163
        i = i + 1
        UEL(i) = 0.162
        i = i + 1
        UEL(i) = 0.161
        i = i + 1
        UEL(i) = 0.16
        i = i + 1
        UEL(i) = 0.159
        i = i + 1
        UEL(i) = 0.158
        i = i + 1
        UEL(i) = 0.157
        i = i + 1
        UEL(i) = 0.156
        i = i + 1
        UEL(i) = 0.155
        i = i + 1
        UEL(i) = 0.154
        i = i + 1
        UEL(i) = 0.153
        i = i + 1
        UEL(i) = 0.152
        i = i + 1
        UEL(i) = 0.151
        i = i + 1
        UEL(i) = 0.15
        i = i + 1
        UEL(i) = 0.149
        i = i + 1
        UEL(i) = 0.148
        i = i + 1
        UEL(i) = 0.147
        i = i + 1
        UEL(i) = 0.146
        i = i + 1
        UEL(i) = 0.145
        i = i + 1
        UEL(i) = 0.144
        i = i + 1
        UEL(i) = 0.143
        i = i + 1
        UEL(i) = 0.142
        i = i + 1
        UEL(i) = 0.141
        i = i + 1
        UEL(i) = 0.14
        i = i + 1
        UEL(i) = 0.139
        i = i + 1
        UEL(i) = 0.138
        i = i + 1
        UEL(i) = 0.137
        i = i + 1
        UEL(i) = 0.136
        i = i + 1
        UEL(i) = 0.135
        i = i + 1
        UEL(i) = 0.134
        i = i + 1
        UEL(i) = 0.133
        i = i + 1
        UEL(i) = 0.132
        i = i + 1
        UEL(i) = 0.131
        i = i + 1
        UEL(i) = 0.13
        i = i + 1
        UEL(i) = 0.129
        i = i + 1
        UEL(i) = 0.128
        i = i + 1
        UEL(i) = 0.127
        i = i + 1
        UEL(i) = 0.126
        i = i + 1
        UEL(i) = 0.125
        i = i + 1
        UEL(i) = 0.124
        i = i + 1
        UEL(i) = 0.123
        i = i + 1
        UEL(i) = 0.122
        i = i + 1
        UEL(i) = 0.121
        i = i + 1
        UEL(i) = 0.12
        i = i + 1
        UEL(i) = 0.119
        i = i + 1
        UEL(i) = 0.118
        i = i + 1
        UEL(i) = 0.117
        i = i + 1
        UEL(i) = 0.116
        i = i + 1
        UEL(i) = 0.115
        i = i + 1
        UEL(i) = 0.114
        i = i + 1
        UEL(i) = 0.113
        i = i + 1
        UEL(i) = 0.112
        i = i + 1
        UEL(i) = 0.111
        i = i + 1
        UEL(i) = 0.11
        i = i + 1
        UEL(i) = 0.109
        i = i + 1
        UEL(i) = 0.108
        i = i + 1
        UEL(i) = 0.107
        i = i + 1
        UEL(i) = 0.106
        i = i + 1
        UEL(i) = 0.105
        i = i + 1
        UEL(i) = 0.104
        i = i + 1
        UEL(i) = 0.103
        i = i + 1
        UEL(i) = 0.102
        i = i + 1
        UEL(i) = 0.101
        i = i + 1
        UEL(i) = 0.1
        i = i + 1
        UEL(i) = 0.099
        i = i + 1
        UEL(i) = 0.098
        i = i + 1
        UEL(i) = 0.097
        i = i + 1
        UEL(i) = 0.096
        i = i + 1
        UEL(i) = 0.095
        i = i + 1
        UEL(i) = 0.094
        i = i + 1
        UEL(i) = 0.093
        i = i + 1
        UEL(i) = 0.092
        i = i + 1
        UEL(i) = 0.091
        i = i + 1
        UEL(i) = 0.09
        i = i + 1
        UEL(i) = 0.089
        i = i + 1
        UEL(i) = 0.088
        i = i + 1
        UEL(i) = 0.087
        i = i + 1
        UEL(i) = 0.086
        i = i + 1
        UEL(i) = 0.085
        i = i + 1
        UEL(i) = 0.084
        i = i + 1
        UEL(i) = 0.083
        i = i + 1
        UEL(i) = 0.082
        i = i + 1
        UEL(i) = 0.081
        i = i + 1
        UEL(i) = 0.08
        i = i + 1
        UEL(i) = 0.079
        i = i + 1
        UEL(i) = 0.078
        i = i + 1
        UEL(i) = 0.077
        i = i + 1
        UEL(i) = 0.076
        i = i + 1
        UEL(i) = 0.075
        i = i + 1
        UEL(i) = 0.074
        i = i + 1
        UEL(i) = 0.073
        i = i + 1
        UEL(i) = 0.072
        i = i + 1
        UEL(i) = 0.071
        i = i + 1
        UEL(i) = 0.07
        i = i + 1
        UEL(i) = 0.069
        i = i + 1
        UEL(i) = 0.068
        i = i + 1
        UEL(i) = 0.067
        i = i + 1
        UEL(i) = 0.066
        i = i + 1
        UEL(i) = 0.065
        i = i + 1
        UEL(i) = 0.064
        i = i + 1
        UEL(i) = 0.063
        i = i + 1
        UEL(i) = 0.062
        i = i + 1
        UEL(i) = 0.061
        i = i + 1
        UEL(i) = 0.06
        i = i + 1
        UEL(i) = 0.059
        i = i + 1
        UEL(i) = 0.058
        i = i + 1
        UEL(i) = 0.057
        i = i + 1
        UEL(i) = 0.056
        i = i + 1
        UEL(i) = 0.055
        i = i + 1
        UEL(i) = 0.054
        i = i + 1
        UEL(i) = 0.053
        i = i + 1
        UEL(i) = 0.052
        i = i + 1
        UEL(i) = 0.051
        i = i + 1
        UEL(i) = 0.05
        i = i + 1
        UEL(i) = 0.049
        i = i + 1
        UEL(i) = 0.048
        i = i + 1
        UEL(i) = 0.047
        i = i + 1
        UEL(i) = 0.046
        i = i + 1
        UEL(i) = 0.045
        i = i + 1
        UEL(i) = 0.044
        i = i + 1
        UEL(i) = 0.043
        i = i + 1
        UEL(i) = 0.042
        i = i + 1
        UEL(i) = 0.041
        i = i + 1
        UEL(i) = 0.04
        i = i + 1
        UEL(i) = 0.039
        i = i + 1
        UEL(i) = 0.038
        i = i + 1
        UEL(i) = 0.037
        i = i + 1
        UEL(i) = 0.036
        i = i + 1
        UEL(i) = 0.035
        i = i + 1
        UEL(i) = 0.034
        i = i + 1
        UEL(i) = 0.033
        i = i + 1
        UEL(i) = 0.032
        i = i + 1
        UEL(i) = 0.031
        i = i + 1
        UEL(i) = 0.03
        i = i + 1
        UEL(i) = 0.029
        i = i + 1
        UEL(i) = 0.028
        i = i + 1
        UEL(i) = 0.027
        i = i + 1
        UEL(i) = 0.026
        i = i + 1
        UEL(i) = 0.025
        i = i + 1
        UEL(i) = 0.024
        i = i + 1
        UEL(i) = 0.023
        i = i + 1
        UEL(i) = 0.022
        i = i + 1
        UEL(i) = 0.021
        i = i + 1
        UEL(i) = 0.02
        i = i + 1
        UEL(i) = 0.019
        i = i + 1
        UEL(i) = 0.018
        i = i + 1
        UEL(i) = 0.017
        i = i + 1
        UEL(i) = 0.016
        i = i + 1
        UEL(i) = 0.015
        i = i + 1
        UEL(i) = 0.014
        i = i + 1
        UEL(i) = 0.013
        i = i + 1
        UEL(i) = 0.012
        i = i + 1
        UEL(i) = 0.011
        i = i + 1
        UEL(i) = 0.01
        i = i + 1
        UEL(i) = 0.009
        i = i + 1
        UEL(i) = 0.008
        i = i + 1
        UEL(i) = 0.007
        i = i + 1
        UEL(i) = 0.006
        i = i + 1
        UEL(i) = 0.005
        i = i + 1
        UEL(i) = 0.004
        i = i + 1
        UEL(i) = 0.003
        i = i + 1
        UEL(i) = 0.002
        i = i + 1
        UEL(i) = 0.001
        i = i + 1

    End Sub

    ''' <summary>
    ''' Tries sizes 1 to 10000 and returns the first whose cumulative probability of at most the
    ''' expected errors, at rate TDR, is no greater than Risk. With EER 0 the expected count is 0,
    ''' so this is the smallest n with (1-TDR)^n &lt;= Risk: for TDR 0.05 and Risk 0.05, 0.95^58 is
    ''' about 0.051 and 0.95^59 about 0.0485, giving 59.
    ''' </summary>
    Function xlBinomialSampleSize(ByVal Risk As Double, ByVal EER As Double, ByVal TDR As Double) As Integer
        'Purpose: To determine the random auditing sample size.

        Dim ss As Integer
        Dim dBeta As Double
        Dim dOccRate As Integer

        xlBinomialSampleSize = 0    'To be used in the case no results arrived.

        For ss = 1 To 10000

            ' Same expected-count formula as SetResults, so the count tested here matches the one
            ' shown there; the rounded Double is converted implicitly to Integer.
            dOccRate = System.Math.Round(EER * ss + 0.5)
            dBeta = xlBinomial(dOccRate, ss, TDR)

            If dBeta <= Risk Then
                Exit For
            End If

        Next

        xlBinomialSampleSize = ss

    End Function

    ''' <summary>
    ''' Calls Excel's BINOMDIST with cumulative True, giving the probability of at most k
    ''' occurrences in n trials at rate p. An exception from the call is discarded and 0 is
    ''' returned.
    ''' </summary>
    Function xlBinomial(ByVal k As Integer, ByVal n As Integer, ByVal p As Double) As Double
        'Purpose: To calculate the binomial probability of k successes given sample size n
        '         and population occurrence rate p
        '
        Dim Result As Double

        ' With k above n every outcome counts, so the cumulative probability is 1.
        If k > n Then
            xlBinomial = 1
            Exit Function
        End If

        Try
            Result = AddinModule.ExcelApp.WorksheetFunction.BinomDist(k, n, p, True)
        Catch ex As Exception
        End Try


        xlBinomial = Result

    End Function

    ''' <summary>
    ''' Copies the grid to a new worksheet: headers in bold on row 1, then grid row r, column c-1
    ''' into sheet row r+1, column c. It stops quietly if no sheet is created or none is active, and
    ''' takes the active sheet to be the new one.
    ''' </summary>
    Private Sub cmdToSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToSheet.Click
        Dim Target As String
        Dim r As Integer
        Dim c As Integer
        Dim ThisSheet As Excel.Worksheet

        Target = xlCreateNewSheet("Sample Size", "", False, False, 30, Nothing)
        If Target = "" Then Exit Sub

        ThisSheet = AddinModule.ExcelApp.ActiveSheet
        If ThisSheet Is Nothing Then Exit Sub

        With ThisSheet
            .Range(xlMakeCellRange(1, 1)).Value = Grid.Item(0, 0)
            ' Errors in the remaining header writes and bold formatting are ignored so that one
            ' failed cell does not stop the export.
            On Error Resume Next
            .Range(xlMakeCellRange(1, 1)).Font.Bold = True
            .Range(xlMakeCellRange(1, 2)).Value = Grid.Item(0, 1)
            .Range(xlMakeCellRange(1, 2)).Font.Bold = True
            .Range(xlMakeCellRange(1, 3)).Value = Grid.Item(0, 2)
            .Range(xlMakeCellRange(1, 3)).Font.Bold = True
            On Error GoTo 0

            For r = 1 To Grid.Rows.Count - 1
                For c = 1 To 3
                    .Range(xlMakeCellRange(r + 1, c)).Value = Grid.Item(r, c - 1)
                Next
            Next
            ' After the loop r equals Grid.Rows.Count, which is the last sheet row written, so
            ' AutoFit covers the whole copied block.
            .Range(xlMakeRange(1, 1, r, 3)).Columns.AutoFit()
        End With


    End Sub

    ''' <summary>
    ''' Prints the grid titled from message 3201, showing the page setup dialog first.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Grid.PrintGrid(aaMsg(3201, "Results", False), C1.Win.C1FlexGrid.PrintGridFlags.ShowPageSetupDialog)
    End Sub

    ''' <summary>
    ''' A new risk invalidates the table, so the results are cleared.
    ''' </summary>
    Private Sub cmbRisks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRisks.SelectedIndexChanged

        Risk = cmbRisks.SelectedIndex + 1
        ClearResults()

    End Sub

    ''' <summary>
    ''' Shrinks the grid to the header plus one blank row and disables the export. bClearGridOnly
    ''' keeps the two result boxes, which txtSampleSize_TextChanged needs, since clearing the
    ''' sample-size box inside its own change handler would fire that handler again.
    ''' </summary>
    Private Sub ClearResults(Optional ByVal bClearGridOnly As Boolean = False)

        If Not bClearGridOnly Then
            txtSampleSize.Text = ""
            txtMaxDeviations.Text = ""

        End If

        While Grid.Rows.Count > 2
            Grid.RemoveItem(1)
        End While
        Grid.Item(1, 0) = ""
        Grid.Item(1, 1) = ""
        Grid.Item(1, 2) = ""

        cmdToSheet.Enabled = False

    End Sub
    ''' <summary>
    ''' Shows a tooltip of the form "If n errors are found then there is a c% certainty..." for the
    ''' selected row, with c = 100 - Risk, for example 95 at a 5% risk. Only data rows whose limit
    ''' column holds text get one, so summary rows are left without.
    ''' </summary>
    Private Sub Grid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid.RowColChange
        Dim row As Integer
        Dim col As Integer
        Dim cr As Integer

        row = Grid.Row
        col = Grid.Col

        cr = 100 - Risk

        If row > 0 And Grid.Item(row, 2) <> "" Then
            toolTip1.SetToolTip(Grid, aaMsg(2779, "If ", False) & Grid.Item(row, 0) & aaMsg(2780, " errors are found then there is a ", False) & cr & aaMsg(2781, "% certainty that the population rate does not exceed ", False) & Grid.Item(row, 2))
            toolTip1.Active = True
        End If

    End Sub

    ''' <summary>
    ''' Clearing the results also empties txtSampleSize, whose handler then exits without
    ''' rebuilding, since empty text fails CInt or the rates fail their range check.
    ''' </summary>
    Private Sub txtEER_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEER.TextChanged

        ' if the user modifies the EER, the results and to-sheet button
        ' need to be disabled.

        ClearResults()

    End Sub
    ''' <summary>
    ''' Rebuilds the table for a sample size typed by the user, without running the size search. It
    ''' repeats GetParms' range checks silently and exits on bad rates or a non-integer size,
    ''' leaving the old results in place.
    ''' </summary>
    Private Sub txtSampleSize_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSampleSize.TextChanged

        Dim EER As Double
        Dim TDR As Double
        Dim ss As Integer

        If bCalc Then Exit Sub

        ' Check to see if the user has typed in a legit EER and TDR.
        EER = jwCDbl(Me.txtEER.Text)
        If EER < 0 Or EER > 25 Then
            Exit Sub
        End If

        TDR = jwCDbl(Me.txtTDR.Text)
        If TDR < 0 Or TDR > 100 Then
            Exit Sub
        Else

            EER = EER / 100
            TDR = TDR / 100
            ' Make sure that the Item is an integer.

            On Error Resume Next
            ' With On Error Resume Next active, text that CInt cannot convert sets Err instead of
            ' throwing, and the check below ends the handler.
            ss = CInt(txtSampleSize.Text)
            If Err.Number <> 0 Then
                Exit Sub
            End If
            ' Only the grid is cleared so the typed size stays in its box.
            ClearResults(True)

            SetResults(ss, EER, TDR)
            Me.cmdToSheet.Enabled = True

        End If


    End Sub
    Private Sub txtTDR_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTDR.TextChanged

        ' if the user modifies the TDR, the results and to-sheet button
        ' need to be disabled.

        ClearResults()


    End Sub
End Class
