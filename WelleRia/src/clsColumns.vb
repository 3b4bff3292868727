''' <summary>
''' Keeps an ordered, 1-based list of worksheet column numbers, a parallel array of totals and a
''' staging array of replacement numbers, all sized once to xlaMaxCols() in New. Columns come in by
''' number, by name through the schema's ColumnNumber, from a schema's selection flags or from a
''' list-box array. Add drops numbers below 1 and, when bNoDups is set, numbers already in the list.
''' FieldList and IsColumn read positions 1 to nColumns, and UpdateColumnNos copies the NewColumnNo
''' entries over ColumnNo for those same positions.
''' </summary>
Class clsColumns
    Private mColumnNo() As Integer
    Private mTotals() As Double
    Private mNewColumnNo() As Integer
    Public bNoDups As Boolean = False

    ' We use nTotals for the Keep Count info (No of rows assigned
    ' to the Category when Rebinning)

    Default Public Property Totals(ByVal i As Integer) As Double
        Get
            Totals = mTotals(i)
        End Get
        Set(ByVal Value As Double)
            mTotals(i) = Value
        End Set
    End Property
    ''' <summary>
    ''' nTotals is another name for nColumns, so setting it changes how many entries every loop in
    ''' this class reads.
    ''' </summary>
    Public Property nTotals As Integer
        Get
            nTotals = nColumns
        End Get
        Set(ByVal Value As Integer)
            nColumns = Value
        End Set
    End Property

    Sub New()
        ReDim mTotals(xlaMaxCols())
        ReDim mColumnNo(xlaMaxCols())
        ReDim mNewColumnNo(xlaMaxCols())
    End Sub
    Public nColumns As Integer = 0
    Public Property ColumnNo(i As Integer) As Integer
        Get
            ColumnNo = mColumnNo(i)
        End Get
        Set(ByVal Value As Integer)
            mColumnNo(i) = Value
        End Set
    End Property
    Public Property NewColumnNo(i As Integer) As Integer
        Get
            NewColumnNo = mNewColumnNo(i)
        End Get
        Set(ByVal Value As Integer)
            mNewColumnNo(i) = Value
        End Set
    End Property
    Public Sub AddColumnsFromListBox(lst As Object, Schema As clsWorksheetSchema)
        Dim nCnt = UBound(lst)
        ' A list holding only the entry "@@@" adds nothing; otherwise every entry is appended here
        ' directly, without Add's checks for zero or duplicate numbers.
        If (nCnt = 1) And (lst(nCnt) = "@@@") Then Exit Sub
        Dim n = nColumns
        nColumns = nColumns + nCnt
        For i = 1 To nCnt
            n = n + 1
            Me.mColumnNo(n) = Schema.ColumnNumber(lst(i), True)
        Next i
    End Sub

    Public Sub AddSelectedColumns(Schema As clsWorksheetSchema)

        For col = 1 To Schema.nCols
            If (Schema.bColSelected(col)) Then
                Add(col)
            End If
        Next col
    End Sub

    Public Sub AddByName(nm As String, Schema As clsWorksheetSchema)
        Dim c As Integer = Schema.ColumnNumber(nm, True)
        Add(c)
    End Sub

    Public Sub Add(c As Integer)
        If (c <= 0) Then Exit Sub
        If (bNoDups) Then
            For i = 1 To nColumns
                If (Me.mColumnNo(i) = c) Then
                    Exit Sub
                End If
            Next i
        End If
        nColumns = nColumns + 1
        mColumnNo(nColumns) = c
    End Sub

    Public Sub Clear()
        ' Only the count is reset; old numbers stay in the arrays until later adds overwrite them.
        nColumns = 0
    End Sub

    Public Function FieldList(Separ As String, Schema As clsWorksheetSchema) As String
        FieldList = ""
        For i = 1 To nColumns
            FieldList = FieldList + Schema.ColumnName(mColumnNo(i), False)
            ' With columns A, B and C and Separ ",", the result is "A, B, C".
            If (i < nColumns) Then FieldList = FieldList + Separ + " "
        Next i
    End Function

    Public Function IsColumn(c As Integer) As Integer
        IsColumn = 0
        For i = 1 To nColumns
            If ((Me.mColumnNo(i) = c)) Then
                IsColumn = i
                Exit For
            End If
        Next i
    End Function

    Public Sub UpdateColumnNos()
        For i = 1 To nColumns
            mColumnNo(i) = mNewColumnNo(i)
        Next i
    End Sub
End Class
