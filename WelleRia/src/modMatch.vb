Module modMatch

    ' parameters:
    '   s1, s2      strings to compare
    '   Direction   1 = Strings start at left, 0 = Strings end at right

    Public Function matchJW(ByVal s1 As String, ByVal s2 As String, ByVal Direction As Integer) As Double
        ' Here we purify our input strings by HAVING ONLY CAPITALS AND NUMBERS
        s1 = matchCleanString(s1)
        s2 = matchCleanString(s2)

        Dim i As Integer
        Dim CompL1 As Integer, CompL2 As Integer
        Dim LSmaller As Integer
        Dim Count As Integer
        CompL1 = Len(s1)
        CompL2 = Len(s2)

        ' Input with no letters or digits, e.g. "--", is empty after cleaning and returns 0.
        If CompL1 = 0 Or CompL2 = 0 Then
            matchJW = 0
            Exit Function
        End If
        ' Get the smaller string, which should be the least popular during the comparision
        If CompL1 >= CompL2 Then
            LSmaller = CompL2
        Else
            LSmaller = CompL1
        End If
        ' Reverse or not - depending upon (p) direction checker above
        If Direction = 1 Then
            ' Reversing both strings makes the loop compare trailing characters; any other
            ' Direction compares leading ones.
            s1 = matchReverseString(s1)
            s2 = matchReverseString(s2)
        End If
        ''looper sa taas -- dapat mag cocompare muna yung unang char ng dalawang string, then 2nd char,,ganun hanggat LSmaller.
        '' allocate variables for the compare portion..!!
        Count = 0
        ' Counts only the unbroken run of equal characters from position 1. "ABCX" against "ABD"
        ' gives Count 2 with LSmaller 3.
        For i = 1 To LSmaller
            If Mid(s1, i, 1) <> Mid(s2, i, 1) Then
                Exit For
            Else
                'since they are the same, then add 1 to the variable that counts the number of matched characters
                Count = Count + 1
            End If
        Next i
        matchJW = Count / LSmaller
    End Function

    ''' <summary>
    ''' Empty input returns an empty string.
    ''' </summary>
    Public Function matchReverseString(ByVal s As String) As String

        Dim CompLen As Integer
        Dim ReversedS As String
        Dim i As Integer

        ReversedS = ""
        ' Find length of the string
        CompLen = Len(s)
        ' Now build to the original string using the local buffer
        For i = CompLen To 1 Step -1
            ReversedS = ReversedS + Mid$(s, i, 1)
        Next

        ' Finally, return the reversed string to the calling function
        matchReverseString = ReversedS

    End Function

    ''' <summary>
    ''' Upper-cases each character before the range test so lower-case letters survive. "a-b 1"
    ''' becomes "AB1".
    ''' </summary>
    Function matchCleanString(ByVal s As String) As String
        Dim compLen As Integer, BuildS As String
        Dim i As Integer, MidS As String

        compLen = Len(s)
        BuildS = ""
        For i = 1 To compLen
            'kinukhang yung char sa index na (i) at kung
            'capital siya or number stock siya sa sting na BuildS,
            'malay mo una pala yung number bago yung letter kaya..
            MidS = Mid$(s, i, 1).ToUpper()
            Select Case MidS
                Case "A" To "Z"
                Case "0" To "9"
                Case Else
                    GoTo NextLoop
            End Select
            ' If got to here, then the alphabetical character is good enough to process.
            ' An alphanumerical character has been encountered, so get it.
            BuildS = BuildS & MidS
NextLoop:
        Next i
        ' Copy the "clean" string to the passed parameter in
        ' preparation for JaroWinkler Measure...!!
        matchCleanString = BuildS
    End Function

    Private Function matchMinimum(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Integer

        Dim mi As Integer
        mi = a
        If (b < mi) Then
            mi = b
        End If
        If (c < mi) Then
            mi = c
        End If
        matchMinimum = mi
    End Function
    ''' <summary>
    ''' Levenshtein edit distance on the cleaned strings: the fewest single-character inserts,
    ''' deletes and substitutions. "KITTEN" against "SITTING" gives 3.
    ''' </summary>
    Public Function matchLD(ByVal s As String, ByVal t As String) As Integer
        s = matchCleanString(s)
        t = matchCleanString(t)
        Dim d(,) As Integer ' // matrix
        Dim n As Integer ' length of s
        Dim m As Integer ' // length of t
        Dim i As Integer ' iterates through s
        Dim j As Integer ' iterates through t
        Dim s_i As String  ' ith character of s
        Dim t_j As String  '// jth character of t
        Dim cost As Integer ' // cost

        '// Step 1
        n = Len(s)
        m = Len(t)
        ' An empty side costs the full length of the other.
        If (n = 0) Then
            matchLD = m
            Exit Function
        End If
        If (m = 0) Then
            matchLD = n
            Exit Function
        End If

        ' ReDim bounds are inclusive, so d holds (n+1) by (m+1) cells; row and column 0 hold
        ' distances from the empty prefix.
        ReDim d(n, m)

        '// Step 2

        For i = 0 To n
            d(i, 0) = i
        Next

        For j = 0 To m
            d(0, j) = j
        Next

        '// Step 3
        For i = 1 To n

            s_i = Mid(s, i, 1)

            '// Step 4
            For j = 1 To m

                t_j = Mid(t, j, 1)

                '// Step 5
                If (s_i = t_j) Then
                    cost = 0
                Else
                    cost = 1
                End If

                '// Step 6
                d(i, j) = matchMinimum(d(i - 1, j) + 1, d(i, j - 1) + 1, d(i - 1, j - 1) + cost)
            Next
        Next
        '// Step 7
        matchLD = d(n, m)
        Erase d
    End Function
End Module
