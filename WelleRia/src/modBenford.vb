''' <summary>
''' Runs Benford's-law and related checks over a table of keyed amounts. BenfordInitData copies each
''' row's key values and amount into benData, splits the rows into subsets of equal keys, and fills
''' the expected digit-frequency table. Each test routine then takes one subset number and writes
''' its result into module-level arrays and counters that the caller reads afterwards.
''' SetBenfordStrataBands and SetBenfordMultiples must run before the profile and round-number
''' tests, which read their settings. Every test overwrites the shared result arrays, so results
''' must be read before the next test runs, and BenfordFinitData shrinks the large arrays when the
''' run is done.
''' </summary>
Module modBenford
    ''' <summary>
    ''' Low and high band limits in slots 1 through 12, where band n uses slots 2n-1 and 2n and slot
    ''' 0 is unused. SetBenfordStrataBands fills it and benfordProfileTest reads it both as text
    ''' labels and as numbers.
    ''' </summary>
    Public BenfordStrataBands(12) As Object
    Public nBenfordStrataBands As Integer
    Public benUseNewF2d As Boolean

    ''' <summary>
    ''' Besides bounding subsets by name, this value supplies the thousands-place multiplier in the
    ''' fourth and fifth digit sums of BenfordNthDigitFrequency, so changing it changes those
    ''' expected frequencies.
    ''' </summary>
    Public Const MaxBenSubsets = 1000
    ''' <summary>
    ''' One amount and a count. BenfordSummary holds one record per row, and BenfordSummed holds one
    ''' per distinct amount with Count set to how often that amount occurs.
    ''' </summary>
    Structure BenfordSummaryRecord
        Dim Amount As Object
        Dim Count As Integer
    End Structure
    ''' <summary>
    ''' A run of benData rows that share the same key values, covering rows startRow through
    ''' startRow + nRows - 1; sName holds those key values by key position from 1.
    ''' </summary>
    Structure BenfordSubset
        Dim startRow As Integer
        Dim nRows As Integer
        Dim sName() As String
        Dim KeyValues() As String
    End Structure
    ''' <summary>
    ''' One strata band's result: lCnt is the number of rows in the band and vAmt their summed
    ''' amount. Details is a display label, and ddDetails is the same range prefixed by the amount
    ''' field name.
    ''' </summary>
    Structure BenfordProfileRecord
        Dim lCnt As Integer
        Dim vAmt As Object
        Dim Details As String
        Dim ddDetails As String
    End Structure
    ''' <summary>
    ''' One loaded row, where Values(1) to Values(benKeys) hold the key values and Values(4) holds
    ''' the amount.
    ''' </summary>
    Structure BenfordRows
        Dim Values() As Object
    End Structure

    ''' <summary>
    ''' Leading characters removed by Benfordize so the string starts at the first nonzero digit.
    ''' </summary>
    Dim benTrimChars() As Char = {".", "0"}

    ''' <summary>
    ''' Six band results at indices 1 to 6, rebuilt by each benfordProfileTest call; index 0 is
    ''' unused.
    ''' </summary>
    Public BenfordProfile(6) As BenfordProfileRecord
    Public BenfordProfileGrandTotal As Object
    ''' <summary>
    ''' Per-row amounts of the current subset. The duplication, NFF and RSF tests fill it, and
    ''' BenfordSummarizeAmounts reorders it by amount.
    ''' </summary>
    Public BenfordSummary() As BenfordSummaryRecord
    Public BenfordSummaryTemp() As BenfordSummaryRecord
    Public BenfordNFF As Object
    Public BenfordRSF As Object
    ''' <summary>
    ''' Distinct amounts with their occurrence counts, sorted by count; nBenfordSummed holds how
    ''' many entries are filled from index 1.
    ''' </summary>
    Public BenfordSummed() As BenfordSummaryRecord
    Public nBenfordSummed As Long
    ''' <summary>
    ''' Divisors from SetBenfordMultiples, held in slots 1 to nBenfordMultiples. An amount is round
    ''' when any of them divides it exactly.
    ''' </summary>
    Public BenfordMultiples(12) As Integer
    Public nBenfordMultiples As Integer
    Public nBenfordRound As Integer

    Public nBenfordExcluded As Integer

    'Table of Benford 1st,2nd and mean 3rd through 5th digit frequencies
    Private Benfords(9, 5) As Double

    'Variables holding Benford Test results that don't change with subset
    Public BenfordNFFn As Object

    'arrays for three digit Benford tests
    Public benDigitfb(999) As Object
    ''' <summary>
    ''' Observed share of each digit or digit group in the subset, indexed by the digit value
    ''' itself: 1 to 9, 0 to 9, 10 to 99, 100 to 999 or 0 to 99, depending on the test. benDigitfb
    ''' holds the expected share at the same index.
    ''' </summary>
    Public benDigitf(999) As Object
    ''' <summary>
    ''' Raw counts behind benDigitf at the same indices. Each test zeroes only the index range it
    ''' uses, so entries outside that range keep values from earlier tests.
    ''' </summary>
    Public benDigitc(999) As Object

    ''' <summary>
    ''' Loaded rows run from index 1 to benRows; index 0 is unused.
    ''' </summary>
    Public benData() As BenfordRows
    ''' <summary>
    ''' Subsets run from index 1 to bennSubsets, and every test routine takes an index into this
    ''' array.
    ''' </summary>
    Public benSubset() As BenfordSubset
    ''' <summary>
    ''' When set before BenfordInitData, rows are split into subsets by key; otherwise all rows form
    ''' subset 1.
    ''' </summary>
    Public benSubsets As Boolean
    Public bennSubsets As Integer
    Public benKeys As Integer
    Public benRows As Integer
    Public benCols As Integer

    ''' <summary>
    ''' Returns True for an amount that leaves no remainder when divided by any configured multiple,
    ''' e.g. 2500 with multiples 100 and 1000. With no multiples configured the result is False. Mod
    ''' works on fractional values too, so 2500.5 is not round.
    ''' </summary>
    Public Function IsBenfordRound(ByVal v) As Boolean
        On Error Resume Next
        Dim i As Integer
        For i = 1 To nBenfordMultiples
            If v Mod BenfordMultiples(i) = 0 Then
                IsBenfordRound = True
                Exit Function
            End If
        Next i
        IsBenfordRound = False
    End Function

    ''' <summary>
    ''' Produces the digits of the absolute value starting at its first significant digit. 1234.5
    ''' becomes "1234.5000", while 0.0456 becomes ".0456" and trims to "456". For values of 1 or
    ''' more the decimal point stays inside the string, and callers read digit positions from the
    ''' left.
    ''' </summary>
    Private Function Benfordize(ByVal v) As String

        Dim s As String

        '(Format the absolute value of v with exactly 4 decimal places)
        s = Format(Math.Abs(v), "#.0000")

        'Trim "." and chars up to but not including the leading digit
        Benfordize = s.TrimStart(benTrimChars)

    End Function

    ''' <summary>
    ''' Leading digit of the amount, e.g. 1 for 1234.5 or 4 for 0.0456.
    ''' </summary>
    Public Function benFirstDigit(ByVal v) As Integer
        Dim s As String
        s = Benfordize(v)
        benFirstDigit = jwVal(Mid(s, 1, 1))
    End Function

    ''' <summary>
    ''' Second character of the trimmed string, e.g. 2 for 1234.5 or 5 for 0.0456.
    ''' </summary>
    Public Function benSecondDigit(ByVal v) As Integer
        Dim s As String
        s = Benfordize(v)
        benSecondDigit = jwVal(Mid(s, 2, 1))
    End Function


    ''' <summary>
    ''' First two characters, e.g. 12 for 1234.5 or 45 for 0.0456; benfordFirstTwoDigitsTest
    ''' excludes results below 10.
    ''' </summary>
    Public Function benFirstTwoDigits(ByVal v) As Integer
        Dim s As String
        s = Benfordize(v)
        benFirstTwoDigits = jwVal(Mid(s, 1, 2))
    End Function

    ''' <summary>
    ''' First three characters, e.g. 123 for 1234.5 or 456 for 0.0456; benfordFirstThreeDigitsTest
    ''' excludes results below 100.
    ''' </summary>
    Public Function benFirstThreeDigits(ByVal v) As Integer
        Dim s As String
        s = Benfordize(v)

        benFirstThreeDigits = jwVal(Mid(s, 1, 3))
    End Function

    ''' <summary>
    ''' Returns the last character of the formatted absolute amount. With bChopCents that is the
    ''' units digit of the whole part; otherwise it is the second decimal place. For 1234.56 the
    ''' result is 4 or 6.
    ''' </summary>
    Public Function benLastDigit(ByVal v As Object, ByVal bChopCents As Boolean) As Integer
        Dim absV As Object
        Dim s As String

        '(Drop the sign)
        absV = Math.Abs(v)

        ' Fix drops the cents without rounding, so 12.70 and 12.50 both give 12, at any size.
        If bChopCents Then
            '(If bChopCents then drop the centavos from the total)
            absV = Fix(absV)
            ' The "#" format shows no decimals, so the last character is the units digit.
            s = Format(absV, "#")
        Else
            ' Two fixed decimals make the last character the cents digit.
            s = Format(absV, "#.00")
        End If

        '(Take the one's place)
        benLastDigit = jwVal(Strings.Right(s, 1))
    End Function

    ''' <summary>
    ''' Works like benLastDigit but takes two places. For 1234.56 it gives 34 with bChopCents and 56
    ''' without, a value that indexes benDigitc from 0 to 99.
    ''' </summary>
    Public Function benLastTwoDigits(ByVal v As Object, ByVal bChopCents As Boolean) As Integer
        Dim absV As Object
        Dim s As String

        '(Drop the sign)
        absV = Math.Abs(v)

        If bChopCents Then
            '(If bChopCents then drop the centavos from the total)
            absV = Fix(absV)
            s = Format(absV, "#")
        Else
            s = Format(absV, "#.00")
        End If

        '(Take the last two places)
        benLastTwoDigits = jwVal(Strings.Right(s, 2))

    End Function


    ''' <summary>
    ''' Reads a "|"-separated list whose first field gives how many values follow, then stores
    ''' consecutive values as low/high pairs into BenfordStrataBands. Pairing stops at the first
    ''' empty value or after six pairs. For example, fields 4|0|100|100.01|1000 yield two bands: 0
    ''' to 100 and 100.01 to 1000.
    ''' </summary>
    Public Sub SetBenfordStrataBands(ByVal bands As String)
        Dim s() As String
        Dim n As Double
        Dim r() As Object
        Dim i As Integer

        nBenfordStrataBands = 0
        s = ParseString(bands, "|", 12)
        n = jwVal(s(0))

        ' r has room past the twelve possible values, so reading r(i + 1) for the last pair stays
        ' in range. Unset slots are Nothing, which compares equal to the empty string and ends the
        ' loop.
        ReDim r(16)
        For i = 1 To n
            r(i - 1) = s(i)
        Next i

        i = 0
        Do
            If r(i) = "" Then Exit Do
            ' Pair index i maps to slots i + 1 and i + 2, so r(0) and r(1) become band 1's low and
            ' high.
            BenfordStrataBands(i + 1) = r(i)
            BenfordStrataBands(i + 2) = r(i + 1)
            nBenfordStrataBands = nBenfordStrataBands + 1
            i = i + 2
        Loop While i <= 11
    End Sub

    ''' <summary>
    ''' Parses the same count-prefixed format into BenfordMultiples, keeping values in order up to
    ''' the first zero or twelve entries. For example, 3|5|10|100 gives multiples 5, 10 and 100.
    ''' </summary>
    Public Sub SetBenfordMultiples(ByVal bands As String)
        Dim s() As String
        Dim n As Double
        Dim r() As Object
        Dim i As Integer

        s = ParseString(bands, "|", 12)
        n = jwVal(s(0))
        ' Pre-filling with zero makes the slots past the parsed count end the copy loop below.
        ReDim r(16)
        For i = 1 To 16
            r(i) = 0
        Next i

        For i = 1 To n
            r(i) = s(i)
        Next i

        nBenfordMultiples = 0
        For i = 1 To 12
            If r(i) = 0 Then Exit For
            nBenfordMultiples = nBenfordMultiples + 1
            BenfordMultiples(nBenfordMultiples) = r(i)
        Next i
    End Sub

    ''' <summary>
    ''' Copies a two-dimensional Data range into benData, with rows from 1, key columns 1 to nKeys
    ''' and the amount in column nKeys + 1. It then builds the subset list and fills the Benfords
    ''' table used by the first and second digit tests.
    ''' </summary>
    Public Sub BenfordInitData(ByVal Data As Object, ByVal nRows As Integer, ByVal nKeys As Integer)
        Dim r As Integer, k As Integer

        ReDim benData(nRows)
        benKeys = nKeys
        benRows = nRows
        benCols = 4
        For r = 1 To nRows
            ' Values always has slots 0 to 4 with the amount stored at 4, so more than three keys
            ' would collide with the amount slot.
            ReDim benData(r).Values(4)
            For k = 1 To benKeys
                benData(r).Values(k) = Data(r, k)
            Next k
            'Load the amount from the column after the last key
            benData(r).Values(4) = Data(r, k)
        Next r

        ' BenfordBubbleSort only groups consecutive rows, so Data must already be ordered by its
        ' key columns for each key combination to form one subset.
        If benSubsets Then
            BenfordBubbleSort()
        Else
            ' A single subset spans every row, so tests called with Subset 1 see the whole table.
            bennSubsets = 1
            ReDim benSubset(bennSubsets)
            ReDim benSubset(bennSubsets).sName(6)
            ReDim benSubset(bennSubsets).KeyValues(6)
            benSubset(bennSubsets).startRow = 1
            benSubset(bennSubsets).nRows = benRows
            benSubset(bennSubsets).sName(1) = ""
            benSubset(bennSubsets).sName(2) = ""
            benSubset(bennSubsets).sName(3) = ""
            benSubset(bennSubsets).KeyValues(1) = ""
            benSubset(bennSubsets).KeyValues(2) = ""
            benSubset(bennSubsets).KeyValues(3) = ""
        End If

        ' The table is indexed by digit 0 to 9 and position 1 to 5. Position 1, digit 0 stays 0
        ' because no amount leads with zero.
        For k = 1 To 5
            For r = 0 To 9
                Benfords(r, k) = BenfordNthDigitFrequency(r, k)
            Next r
        Next k
    End Sub

    ''' <summary>
    ''' Shrinks the large shared arrays back to one element to release their memory, so
    ''' BenfordInitData must run again before further tests.
    ''' </summary>
    Public Sub BenfordFinitData()
        ReDim benData(1)
        ReDim benSubset(1)
        ReDim BenfordSummary(1)
        ReDim BenfordSummed(1)
    End Sub

    ''' <summary>
    ''' Base-10 logarithm by change of base; x must be positive.
    ''' </summary>
    Public Function Log10(ByVal x As Double) As Double
        Log10 = Math.Log(x) / Math.Log(10)
    End Function
    ''' <summary>
    ''' Expected share of a digit in position n under Benford's law, summing log10(1 + 1/p) over
    ''' every prefix p that ends in that digit. For n = 1 and digit 1 this gives log10(2), about
    ''' 0.30103. For n = 2 and digit 0 it adds log10(1 + 1/10), log10(1 + 1/20) through log10(1 +
    ''' 1/90), about 0.11968. Positions other than 1 to 5 return 0.
    ''' </summary>
    Public Function BenfordNthDigitFrequency(ByVal digit As Integer, ByVal n As Integer) As Double
        Dim ft As Double, i As Integer, j As Integer, k As Integer, l As Integer

        ft = 0
        Select Case n
        Case 1
            If digit > 0 Then
                ft = Log10((digit + 1) / digit)
            End If
        Case 2
            For i = 1 To 9
                ft = ft + Log10(1 + (1 / ((i * 10) + digit)))
            Next i
        Case 3
            For i = 1 To 9
                For j = 0 To 9
                    ft = ft + Log10(1 + (1 / ((i * 100) + (j * 10) + digit)))
                Next j
            Next i
        Case 4
            For i = 1 To 9
                For j = 0 To 9
                    For k = 0 To 9
                        ' Here i * MaxBenSubsets supplies the thousands place of the four-digit
                        ' prefix.
                        ft = ft + Log10(1 + (1 / ((i * MaxBenSubsets) + (j * 100) + (k * 10) + digit)))
                    Next k
                Next j
            Next i
        Case 5
            For i = 1 To 9
                For j = 0 To 9
                    For k = 0 To 9
                        For l = 0 To 9
                            ft = ft + Log10(1 + (1 / ((i * 10000) + (j * MaxBenSubsets) + (k * 100) + (l * 10) + digit)))
                        Next l
                    Next k
                Next j
            Next i
        End Select
        BenfordNthDigitFrequency = ft
    End Function

    ''' <summary>
    ''' Expected share of amounts whose leading digits form d, e.g. log10(1.1), about 0.0414, for d
    ''' = 10, and log10(1.01), about 0.0043, for d = 100.
    ''' </summary>
    Public Function BenfordsF2D(ByVal d As Integer) As Double
        BenfordsF2D = Log10(1 + (1 / d))
    End Function

    ''' <summary>
    ''' Moves no rows. It splits benData into runs of consecutive rows with equal keys, one subset
    ''' per run. The first pass counts key changes to size benSubset; the second records each run's
    ''' start, its key values as sName, and its length. Rows A, A, B, B, B give subsets starting at
    ''' rows 1 and 3 with 2 and 3 rows. At least one row must be loaded.
    ''' </summary>
    Public Sub BenfordBubbleSort()
        Dim Shold As BenfordRows, r As Integer, k As Integer

        bennSubsets = 0
        Shold = benData(1)
        For r = 1 To benRows
            If BenfordCompare(benData(r), Shold) <> 0 Then
                bennSubsets = bennSubsets + 1
                Shold = benData(r)
            End If
        Next r

        ' The number of runs is one more than the number of key changes.
        bennSubsets = bennSubsets + 1
        ReDim benSubset(bennSubsets)

        'Set up the subset structure starting points
        bennSubsets = 1

        benSubset(bennSubsets).startRow = 1
        ReDim benSubset(bennSubsets).sName(6)
        ReDim benSubset(bennSubsets).KeyValues(6)

        For k = 1 To benKeys
            benSubset(bennSubsets).sName(k) = benData(1).Values(k)
        Next k

        Shold = benData(1)
        ' After this loop r equals benRows + 1, which the closing statement after it uses to size
        ' the final run.
        For r = 2 To benRows
            If BenfordCompare(benData(r), Shold) <> 0 Then
                Shold = benData(r)
                '(close previous subset)
                benSubset(bennSubsets).nRows = r - benSubset(bennSubsets).startRow
                bennSubsets = bennSubsets + 1
                '(open a new subset)
                benSubset(bennSubsets).startRow = r
                ReDim benSubset(bennSubsets).sName(6)
                ReDim benSubset(bennSubsets).KeyValues(6)

                For k = 1 To benKeys
                    benSubset(bennSubsets).sName(k) = benData(r).Values(k)
                Next k
            End If
        Next r

        'close the last record
        benSubset(bennSubsets).nRows = r - benSubset(bennSubsets).startRow
    End Sub

    ''' <summary>
    ''' Compares two rows key by key from Values(1) and returns 1, -1 or 0 on the first differing
    ''' key; the amount in Values(4) never takes part.
    ''' </summary>
    Public Function BenfordCompare(ByVal r1 As BenfordRows, ByVal r2 As BenfordRows) As Integer

        Dim i As Integer
        For i = 1 To benKeys
            '(no comparison beyond the last key)
            If r1.Values(i) > r2.Values(i) Then
                BenfordCompare = 1
                Exit Function
            ElseIf r1.Values(i) < r2.Values(i) Then
                BenfordCompare = -1
                Exit Function
            End If
        Next i
        'They compare (to the end of the key fields)
        BenfordCompare = 0
    End Function
    ''' <summary>
    ''' Amount of row r as a Double. A value that fails to convert, or an index outside benData,
    ''' gives 0 instead of an error, so such rows count as zero in every test.
    ''' </summary>
    Private Function Amt(ByVal r As Integer) As Double
        Amt = 0

        Try
            Amt = benData(r).Values(4)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Labels the six strata bands, then counts how many subset amounts, and how much in total,
    ''' fall into each configured band. Sentinel bounds -9999999999 and 9999999999 turn the first
    ''' and last labels into open-ended ranges.
    ''' </summary>
    Public Sub benfordProfileTest(ByVal Subset As Integer, ByVal AmountFieldName As String)

        Dim j As Integer, endRow As Integer
        Dim bucket As Integer
        Dim band As Integer
        Dim v As Object
        Dim rcnt As Integer


        rcnt = benSubset(Subset).nRows

        endRow = benSubset(Subset).startRow + rcnt - 1

        If BenfordStrataBands(1) = "-9999999999" Then
            BenfordProfile(1).Details = "<= " & BenfordStrataBands(2)
            BenfordProfile(1).ddDetails = AmountFieldName + " <= " & BenfordStrataBands(2)
        Else
            BenfordProfile(1).Details = BenfordStrataBands(1) & " <= " & BenfordStrataBands(2)
            BenfordProfile(1).ddDetails = AmountFieldName + " > " & BenfordStrataBands(1) & " <= " & BenfordStrataBands(2)
        End If
        BenfordProfile(2).Details = BenfordStrataBands(3) & " <= " & BenfordStrataBands(4)
        BenfordProfile(2).ddDetails = AmountFieldName + " > " & BenfordStrataBands(3) & " <= " & BenfordStrataBands(4)

        BenfordProfile(3).Details = BenfordStrataBands(5) & " <= " & BenfordStrataBands(6)
        BenfordProfile(3).ddDetails = AmountFieldName + " > " & BenfordStrataBands(5) & " <= " & BenfordStrataBands(6)

        BenfordProfile(4).Details = BenfordStrataBands(7) & " <= " & BenfordStrataBands(8)
        BenfordProfile(4).ddDetails = AmountFieldName + " > " & BenfordStrataBands(7) & " <= " & BenfordStrataBands(8)

        BenfordProfile(5).Details = BenfordStrataBands(9) & " <= " & BenfordStrataBands(10)
        BenfordProfile(5).ddDetails = AmountFieldName + " > " & BenfordStrataBands(9) & " <= " & BenfordStrataBands(10)

        If BenfordStrataBands(12) = "9999999999" Then
            BenfordProfile(6).Details = BenfordStrataBands(11) & " >"
            BenfordProfile(6).ddDetails = AmountFieldName + " > " & BenfordStrataBands(11)
        Else
            BenfordProfile(6).Details = BenfordStrataBands(11) & " <= " & BenfordStrataBands(12)
            BenfordProfile(6).ddDetails = AmountFieldName + " > " & BenfordStrataBands(11) & " <= " & BenfordStrataBands(12)
        End If

        'Initialize the profile bands array
        BenfordProfileGrandTotal = 0
        For j = 1 To 6
            BenfordProfile(j).lCnt = 0
            BenfordProfile(j).vAmt = 0
        Next j

        ' BenfordProfileGrandTotal includes every amount, even those outside all bands, so band
        ' totals can sum to less than it.
        For j = benSubset(Subset).startRow To endRow
            v = Amt(j)

            BenfordProfileGrandTotal = BenfordProfileGrandTotal + v

            'set bucket to the first band containing v
            bucket = 0
            ' Both limits are inclusive and the first match wins. With bands 0 to 100 and 100.01
            ' to 1000, 100 lands in band 1 while 100.005 lands in no band. Amounts keep their sign
            ' here, so negatives need a band with negative limits.
            For band = 1 To nBenfordStrataBands
                If v >= jwVal(BenfordStrataBands((band * 2) - 1)) And _
                v <= jwVal(BenfordStrataBands(band * 2)) Then
                    bucket = band
                    Exit For
                End If
            Next band

            If bucket > 0 Then
                BenfordProfile(bucket).lCnt = BenfordProfile(bucket).lCnt + 1
                BenfordProfile(bucket).vAmt = BenfordProfile(bucket).vAmt + v
            End If
        Next j
    End Sub
    ''' <summary>
    ''' Counts first digits 1 to 9 of the absolute amounts, storing each digit's observed share in
    ''' benDigitf and its expected share from the Benfords table in benDigitfb. Every row counts
    ''' toward the denominator, so 30 of 100 rows starting with 1 give 0.30 against 0.30103.
    ''' </summary>
    Public Sub benfordFirstDigitTest(ByVal Subset As Integer)
        Dim i As Integer
        Dim rcnt As Integer, r As Integer, endR As Integer, nRows As Integer
        Dim v As Object

        ' This test excludes no rows, so the counter is only reset.
        nBenfordExcluded = 0
        rcnt = 0

        nRows = benSubset(Subset).nRows
        endR = benSubset(Subset).startRow + nRows - 1

        For i = 1 To 9
            benDigitc(i) = 0
        Next i
        For r = benSubset(Subset).startRow To endR
            v = Math.Abs(Amt(r))
            i = benFirstDigit(v)
            benDigitc(i) = benDigitc(i) + 1
            rcnt = rcnt + 1
        Next r

        For i = 1 To 9
            ' An empty subset gives zero shares rather than a division by zero.
            If rcnt = 0 Then
                benDigitf(i) = 0
            Else
                benDigitf(i) = benDigitc(i) / rcnt
            End If
            benDigitfb(i) = Benfords(i, 1)
        Next i
    End Sub
    ''' <summary>
    ''' Same layout as the first digit test, but counts digits 0 to 9 in the second position.
    ''' </summary>
    Public Sub benfordSecondDigitTest(ByVal Subset As Integer)
        Dim i As Integer
        Dim rcnt As Integer, r As Integer, endR As Integer, nRows As Integer
        Dim v As Object

        nBenfordExcluded = 0
        rcnt = 0

        nRows = benSubset(Subset).nRows
        endR = benSubset(Subset).startRow + nRows - 1

        For i = 0 To 9
            benDigitc(i) = 0
        Next i
        For r = benSubset(Subset).startRow To endR
            v = Math.Abs(Amt(r))
            i = benSecondDigit(v)
            benDigitc(i) = benDigitc(i) + 1
            rcnt = rcnt + 1
        Next r

        For i = 0 To 9
            If rcnt = 0 Then
                benDigitf(i) = 0
            Else
                benDigitf(i) = benDigitc(i) / rcnt
            End If
            ' The expected share for second digit 0 is a fixed value equal to what
            ' BenfordNthDigitFrequency gives for digit 0 in position 2.
            If i = 0 Then
                benDigitfb(i) = 0.11968
            Else
                benDigitfb(i) = Benfords(i, 2)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Counts leading two-digit groups 10 to 99. A result below 10 is counted in nBenfordExcluded
    ''' and left out of the denominator, so shares are over included rows only: 50 rows with 2
    ''' excluded divide by 48.
    ''' </summary>
    Public Sub benfordFirstTwoDigitsTest(ByVal Subset As Integer)
        Dim i As Integer, j As Integer, k As Integer
        Dim rcnt As Integer, r As Integer, endR As Integer, nRows As Integer
        Dim v As Object

        nBenfordExcluded = 0
        rcnt = 0

        nRows = benSubset(Subset).nRows
        endR = benSubset(Subset).startRow + nRows - 1

        For i = 10 To 99
            benDigitc(i) = 0
        Next i
        For r = benSubset(Subset).startRow To endR
            v = Math.Abs(Amt(r))
            i = benFirstTwoDigits(v)
            If i < 10 Then
                nBenfordExcluded = nBenfordExcluded + 1
            Else
                benDigitc(i) = benDigitc(i) + 1
                rcnt = rcnt + 1
            End If
        Next r


        For j = 1 To 9
            For k = 0 To 9
                i = (j * 10) + k
                If rcnt = 0 Then
                    benDigitf(i) = 0
                Else
                    benDigitf(i) = benDigitc(i) / rcnt
                End If
                ' The expected share comes straight from log10(1 + 1/i) rather than from the
                ' Benfords table.
                benDigitfb(i) = BenfordsF2D(i)
            Next k
        Next j
    End Sub
    ''' <summary>
    ''' Three-digit version of the two-digit test, covering groups 100 to 999; results below 100 are
    ''' excluded and counted the same way.
    ''' </summary>
    Public Sub benfordFirstThreeDigitsTest(ByVal Subset As Integer)
        Dim i As Integer, j As Integer, k As Integer, l As Integer
        Dim rcnt As Integer, r As Integer, endR As Integer, nRows As Integer
        Dim v As Object

        nBenfordExcluded = 0
        rcnt = 0

        nRows = benSubset(Subset).nRows
        endR = benSubset(Subset).startRow + nRows - 1
        For i = 100 To 999
            benDigitc(i) = 0
        Next i
        For r = benSubset(Subset).startRow To endR
            v = Math.Abs(Amt(r))
            i = benFirstThreeDigits(v)
            If i < 100 Then
                nBenfordExcluded = nBenfordExcluded + 1
            Else
                benDigitc(i) = benDigitc(i) + 1
                rcnt = rcnt + 1
            End If
        Next r

        'Loop through 100 through 999
        For j = 1 To 9
            For k = 0 To 9
                For l = 0 To 9
                    i = (j * 100) + (k * 10) + l
                    If rcnt = 0 Then
                        benDigitf(i) = 0
                    Else
                        benDigitf(i) = benDigitc(i) / rcnt
                    End If
                    benDigitfb(i) = BenfordsF2D(i)
                Next l
            Next k
        Next j

    End Sub

    ''' <summary>
    ''' Counts the last two digits, 00 to 99, of each amount, taken from the whole part or the cents
    ''' according to bChopCents. Each ending is compared against a flat expected share of 0.01, and
    ''' the denominator is the full subset row count.
    ''' </summary>
    Public Sub benfordLastTwoDigitsTest(ByVal Subset As Integer, ByVal bChopCents As Boolean)
        Dim i As Integer, j As Integer, k As Integer
        Dim rcnt As Integer, r As Integer, endR As Integer
        Dim v As Object

        rcnt = benSubset(Subset).nRows
        endR = benSubset(Subset).startRow + rcnt - 1

        For i = 0 To 99
            benDigitc(i) = 0
        Next i
        For r = benSubset(Subset).startRow To endR
            v = Amt(r)
            i = benLastTwoDigits(v, bChopCents)
            benDigitc(i) = benDigitc(i) + 1
        Next r

        For j = 0 To 9
            For k = 0 To 9
                i = (j * 10) + k
                benDigitf(i) = benDigitc(i) / rcnt
                benDigitfb(i) = 0.01
            Next k
        Next j
    End Sub
    ''' <summary>
    ''' Loads the subset's amounts into BenfordSummary and tallies duplicates, with the same outcome
    ''' as benfordSubsetNumberDuplicationTest: BenfordSummed lists each distinct amount and how
    ''' often it occurs.
    ''' </summary>
    Public Sub benfordNumberDuplicationTest(ByVal Subset As Integer)
        Dim i As Integer, j As Integer, rcnt As Integer
        Dim endRow As Integer

        rcnt = benSubset(Subset).nRows

        endRow = benSubset(Subset).startRow + rcnt - 1

        ReDim BenfordSummary(rcnt)
        j = 1
        For i = benSubset(Subset).startRow To endRow
            BenfordSummary(j).Amount = Amt(i)
            BenfordSummary(j).Count = 0
            j = j + 1
        Next i

        Call BenfordSummarizeAmounts(rcnt)
    End Sub

    ''' <summary>
    ''' Turns BenfordSummary(1 to nRows) into BenfordSummed. Once amounts are sorted, equal ones sit
    ''' together, so one pass counts distinct values and a second builds one Amount/Count record per
    ''' run: 5, 5, 7, 9, 9, 9 give (5, 2), (7, 1), (9, 3). BenfordSummed is then re-sorted by count.
    ''' nRows must be at least 1.
    ''' </summary>
    Public Sub BenfordSummarizeAmounts(ByVal nRows As Integer)
        Dim i As Integer, j As Integer, lastVal As Object
        Dim nRowsSummarized As Integer
        Dim arr
        Dim s As clsSortColumns
        Dim uniqueCounter As Integer

        '******************************************************
        'Sort and summarize (1) the population by amount under 1 account
        s = New clsSortColumns
        ' The third column keeps each record's original index, so whole records can be reordered
        ' after the sort.
        arr = xlCreateRangeArray(nRows, 3)
        For i = 1 To nRows
            arr(i, 1) = BenfordSummary(i).Amount
            arr(i, 2) = BenfordSummary(i).Count
            arr(i, 3) = i
        Next i

        ' Sort key is column 1, the amount.
        s.Add(1, 1, "", "")
        xlSortArray(arr, nRows, 3, s)
        ' Copying through a temporary array keeps the reordering from overwriting records not yet
        ' moved.
        ReDim BenfordSummaryTemp(nRows)
        For i = 1 To nRows
            BenfordSummaryTemp(i) = BenfordSummary(arr(i, 3))
        Next i
        For i = 1 To nRows
            BenfordSummary(i) = BenfordSummaryTemp(i)
        Next i
        ReDim BenfordSummaryTemp(1)

        '(Summarize the population by amount under 1 account)
        lastVal = BenfordSummary(1).Amount
        nRowsSummarized = 0
        For i = 1 To nRows
            ' Counts changes between neighbours; the + 1 below turns that into the number of
            ' distinct amounts.
            If BenfordSummary(i).Amount <> lastVal Then
                nRowsSummarized = nRowsSummarized + 1
                lastVal = BenfordSummary(i).Amount
            End If
        Next i

        'Attempt to minimize the size of the BenfordSummed array
        nRowsSummarized = nRowsSummarized + 1

        ReDim BenfordSummed(nRowsSummarized)
        uniqueCounter = 1
        BenfordSummed(uniqueCounter).Amount = BenfordSummary(1).Amount
        lastVal = BenfordSummary(1).Amount
        j = 1
        ' j counts the current run. It is stored when the amount changes, and once more after the
        ' loop for the last run.
        For i = 2 To nRows
            If BenfordSummary(i).Amount <> lastVal Then
                BenfordSummed(uniqueCounter).Count = j
                uniqueCounter = uniqueCounter + 1
                BenfordSummed(uniqueCounter).Amount = BenfordSummary(i).Amount
                j = 1
                lastVal = BenfordSummary(i).Amount
            Else
                j = j + 1
            End If
        Next i
        BenfordSummed(uniqueCounter).Count = j

        'Now sort the BenfordSummed array by count
        '******************************************************
        arr = xlCreateRangeArray(nRowsSummarized, 3)
        For i = 1 To nRowsSummarized
            arr(i, 1) = BenfordSummed(i).Amount
            arr(i, 2) = BenfordSummed(i).Count
            arr(i, 3) = i
        Next i
        s.Clear()
        ' This time the sort key is column 2, the count.
        s.Add(2, 1, "", "")
        xlSortArray(arr, nRowsSummarized, 3, s)
        '(Overlay the records in the BenfordSummed array with the results of the
        'sort from the arr array.
        ReDim BenfordSummaryTemp(nRowsSummarized)
        For i = 1 To nRowsSummarized
            BenfordSummaryTemp(i) = BenfordSummed(arr(i, 3))
        Next i
        For i = 1 To nRowsSummarized
            BenfordSummed(i) = BenfordSummaryTemp(i)
        Next i
        ReDim BenfordSummaryTemp(1)

        nBenfordSummed = nRowsSummarized

    End Sub

    ''' <summary>
    ''' Computes BenfordNFF as 1 minus the sum of squared counts of repeated amounts divided by
    ''' nRows squared, and BenfordNFFn as the number of distinct amounts that repeat. With 10 rows
    ''' where one amount occurs 3 times, another twice and five are unique, the numerator is 9 + 4 =
    ''' 13, giving 0.87 and 2. A subset with no repeats gives 1.
    ''' </summary>
    Public Sub benfordSubsetNFFTest(ByVal Subset As Integer)
        Dim i As Integer, nRows As Integer, endRow As Integer, nLast As Integer
        Dim numerator As Double, nDuplicateRows As Integer

        '(NFF measures the ratio of numbers with duplicate values
        'within the distribution of a series of numbers.)

        'Collect the amounts for the column
        nRows = benSubset(Subset).nRows
        endRow = benSubset(Subset).startRow + nRows - 1
        ReDim BenfordSummary(nRows)
        nLast = 1
        For i = benSubset(Subset).startRow To endRow
            BenfordSummary(nLast).Amount = Amt(i)
            BenfordSummary(nLast).Count = 0
            nLast = nLast + 1
        Next i

        Call BenfordSummarizeAmounts(nRows)

        numerator = 0
        nDuplicateRows = 0

        For i = 1 To nBenfordSummed
            ' Amounts seen once add nothing to the numerator.
            If BenfordSummed(i).Count > 1 Then
                numerator = numerator + (BenfordSummed(i).Count * BenfordSummed(i).Count)
                nDuplicateRows = nDuplicateRows + 1
            End If
        Next i

        BenfordNFF = 1 - (numerator / (nRows * nRows))
        BenfordNFFn = nDuplicateRows

    End Sub

    ''' <summary>
    ''' Leaves its results in BenfordSummed and nBenfordSummed for the caller.
    ''' </summary>
    Public Sub benfordSubsetNumberDuplicationTest(ByVal Subset As Integer)
        Dim i As Integer, j As Integer, nRows As Integer
        Dim endRow As Integer

        nRows = benSubset(Subset).nRows
        endRow = benSubset(Subset).startRow + nRows - 1

        ReDim BenfordSummary(nRows)
        j = 1
        For i = benSubset(Subset).startRow To endRow
            BenfordSummary(j).Amount = Amt(i)
            BenfordSummary(j).Count = 0
            j = j + 1
        Next i

        Call BenfordSummarizeAmounts(nRows)

    End Sub

    ''' <summary>
    ''' Counts in nBenfordRound the subset amounts that IsBenfordRound accepts. Amounts keep their
    ''' sign, and SetBenfordMultiples must have run first.
    ''' </summary>
    Public Sub benfordSubsetRoundNumbersTest(ByVal Subset As Integer)
        Dim i As Integer, nRows As Integer
        Dim endRow As Integer
        Dim v As Object


        nRows = benSubset(Subset).nRows
        endRow = benSubset(Subset).startRow + nRows - 1

        nBenfordRound = 0
        For i = benSubset(Subset).startRow To endRow
            v = Amt(i)
            If IsBenfordRound(v) Then
                nBenfordRound = nBenfordRound + 1
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Computes BenfordRSF as the last BenfordSummary amount divided by the one before it.
    ''' nBenfordSummed counts distinct amounts, so fewer than two gives 1. The ratio itself reads
    ''' BenfordSummary, so a tie for the largest amount also gives 1, while amounts 10, 50, 200 give
    ''' 4.
    ''' </summary>
    Public Sub benfordSubsetRSFTest(ByVal Subset As Integer)
        Dim i As Integer, n As Integer, nRows As Integer
        Dim endRow As Integer

        nRows = benSubset(Subset).nRows
        endRow = benSubset(Subset).startRow + nRows - 1

        ReDim BenfordSummary(nRows)
        i = 1
        For n = benSubset(Subset).startRow To endRow
            BenfordSummary(i).Amount = Amt(n)
            BenfordSummary(i).Count = 0
            i = i + 1
        Next n

        Call BenfordSummarizeAmounts(nRows)

        ' BenfordSummary is ordered by amount at this point; its last two entries are the two
        ' largest amounts.
        i = nBenfordSummed
        If i < 2 Then
            '(Need at least 2 observations to compute the metric)
            BenfordRSF = 1
        Else
            '(BenfordRSF is the ratio of the largest amount
            'to the second largest)
            BenfordRSF = BenfordSummary(nRows).Amount / BenfordSummary(nRows - 1).Amount
        End If

    End Sub

End Module
