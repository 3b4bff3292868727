''' <summary>
''' Splits a worksheet's data rows into groups of consecutive rows that share the same key values,
''' and can merge another grouped sheet's columns into this one. Init copies each group-by column
''' into keyCells and then scans the rows from row 2 twice: first to count the groups, then to
''' record each group's start row in KeyIndex. The group row, count and range functions all work
''' from those two arrays, and UpdateIndex shifts later start rows by a given count. Join steps
''' through this object and a second one side by side, comparing their keys, and writes the matched
''' values into new columns on the right.
''' </summary>
Class clsGroupBy
    ' Class to perform Group-By on a Workbook
    Public keyCells As Object
    ' keyCells has one count row for each group
    ' and one column for each group-by column.
    ' It contains the Key Values for each group
    Private KeyIndex As Object
    ' keyIndex has one entry for each group.
    ' For each group, it is the row number in
    ' Schema.Ws() where the group starts.
    ' We use this info for Pivot Tables when
    ' copying the row labels from the Detail
    ' at the Head of the Pivot Table.
    Public GroupColumns As clsSortColumns
    Public Schema As clsWorksheetSchema
    Public nGroups As Integer

    Sub Init(oSchema As clsWorksheetSchema, oGroupColumns As clsSortColumns)
        On Error Resume Next
        Schema = oSchema
        GroupColumns = oGroupColumns
        keyCells = xlCreateRangeArray(Schema.nRows, GroupColumns.nKeys)

        ' Also set up the Key Cells array, so we have the
        ' results from calculating the Key Expressions
        For k = 1 To GroupColumns.nKeys
            Dim col = Schema.ColumnValues(GroupColumns.ColumnNo(k), 0, 0)
            For i = 1 To Schema.nRows
                keyCells(i, k) = col(i, 1)
            Next i
        Next k

        ' Add a key to the End - so we know when we reach it
        Dim gt(6), gt2(6)

        ' Row 1 holds headers, so the scan starts at row 2, which is compared with itself and adds
        ' no group. Each change of key from the previous row opens a new group, so rows must be
        ' sorted for equal keys to fall into one group: keys A, A, B, A on rows 2 to 5 give 3
        ' groups.
        nGroups = 1
        GroupColumns.LoadKeys(gt2, 2, keyCells)

        For r1 = 2 To Schema.nRows
            GroupColumns.LoadKeys(gt, r1, keyCells)
            If GroupColumns.CompareKeys(gt, gt2, False, 0) <> 0 Then
                nGroups = nGroups + 1
            End If
            GroupColumns.CopyKeys(gt, gt2, 0)
        Next r1

        ' The same scan records the start rows; for the example above, KeyIndex is 2, 4, 5.
        ReDim KeyIndex(nGroups)
        Dim grp As Integer = 1
        KeyIndex(grp) = 2 ' First Group startes on second row.

        GroupColumns.LoadKeys(gt2, 2, keyCells)
        For r2 = 2 To Schema.nRows
            GroupColumns.LoadKeys(gt, r2, keyCells)
            If GroupColumns.CompareKeys(gt, gt2, False, 0) <> 0 Then
                grp = grp + 1
                KeyIndex(grp) = r2
            End If
            GroupColumns.CopyKeys(gt, gt2, 0)
        Next r2
    End Sub

    Public Function Join(Sec As clsGroupBy,
                Optional bUI As Boolean = False) As Boolean
        ' We assume we are called with Primary (Target) object,
        ' and with the Secondary objectto merge with

        If (Not bVBIDE) Then On Error Resume Next
        Dim GroupBuffer As clsSortColumns
        Join = False

        If (bUI) Then UpdateStatusPC(aaMsg(2661, "Merging...", False), 0, Schema.nRows, "")
        ' Sec's key columns are taken to be its first nKeys columns; vals and fmts cover the rest,
        ' header row included, so vals(1, i) is a column title.
        Dim rng As String = xlMakeRange(1, Sec.GroupColumns.nKeys + 1,
                                              Sec.Schema.nRows, Sec.Schema.nCols)
        Dim vals, fmts
        vals = Sec.Schema.Range(rng).Value
        fmts = Sec.Schema.Range(rng).NumberFormat

        Dim nColumns = Sec.Schema.nCols - Sec.GroupColumns.nKeys
        Dim TempCol = xlCreateRangeArray(Schema.nRows, nColumns)
        Dim coltypes(nColumns) As Integer

        For i = 1 To nColumns
            TempCol(1, i) = Sec.Schema.sSheetName & "." & vals(1, i)
            coltypes(i) = Sec.Schema.iColTypes(Sec.GroupColumns.nKeys + i)
        Next i
        Dim lv1(6), lv2(6)
        GroupBuffer = New clsSortColumns

        Dim k1
        Dim r1 = 2
        Dim r2 = 2
        k1 = Sec.keyCells
        GroupColumns.LoadKeys(lv1, r1, keyCells)
        Sec.GroupColumns.LoadKeys(lv2, r2, k1)

        GroupColumns.bRelaxedCompare = True ' So extra columns ignored

        ' Cancelling only leaves the loop; the rows filled so far are still written, and Join
        ' returns True.
        Dim Frequency = xlaStatusFrequency(Schema.nRows + Sec.Schema.nRows)
        Dim cnt = 0
        Do While (r1 <= Schema.nRows) And (r2 <= Sec.Schema.nRows)
            If cnt Mod Frequency = 0 Then
                UpdateStatus(aaMsg(2661, "Merging...", False), CStr(r1) + " Primary / " + CStr(r2) + " Secondary", -1)
                If (bStatusCancel()) Then Exit Do
            End If
            ' A positive result moves the secondary row on and a negative one moves the primary
            ' row on, a merge that needs both sheets sorted in the same ascending key order.
            Select Case GroupColumns.Compare(Sec.GroupColumns, False)
                Case 0 ' Same records
                    ' Every consecutive primary row with this key receives the same secondary
                    ' row's values; GroupBuffer then saves the secondary keys so that later
                    ' secondary rows repeating them are skipped, and only the first one
                    ' contributes.
                    While (r1 <= Schema.nRows) And (GroupColumns.Compare(Sec.GroupColumns, False) = 0)
                        For col = 1 To nColumns
                            TempCol(r1, col) = vals(r2, col)
                        Next col

                        r1 = r1 + 1
                        cnt = cnt + 1
                        If (r1 <= Schema.nRows) Then GroupColumns.LoadKeys(lv1, r1, keyCells)
                    End While
                    GroupBuffer.Clear()

                    For i = 1 To Sec.GroupColumns.nKeys
                        GroupBuffer.Add(Sec.GroupColumns.ColumnNo(i), Sec.GroupColumns.KeyOrders(i), Sec.GroupColumns.KeyValues(i), Sec.GroupColumns.KeyNames(i))
                    Next i
                    r2 = r2 + 1
                    If (r2 <= Sec.Schema.nRows) Then Sec.GroupColumns.LoadKeys(lv2, r2, k1)
                    Do While (r2 <= Sec.Schema.nRows) And Sec.GroupColumns.Compare(GroupBuffer, False) = 0
                        r2 = r2 + 1
                        cnt = cnt + 1
                        If (r2 <= Sec.Schema.nRows) Then Sec.GroupColumns.LoadKeys(lv2, r2, k1)
                    Loop
                Case Is > 0
                    r2 = r2 + 1
                    cnt = cnt + 1
                    If (r2 <= Sec.Schema.nRows) Then Sec.GroupColumns.LoadKeys(lv2, r2, k1)
                Case Else
                    r1 = r1 + 1
                    cnt = cnt + 1
                    If (r1 <= Schema.nRows) Then GroupColumns.LoadKeys(lv1, r1, keyCells)
            End Select
        Loop

        If (bUI) Then UpdateStatusPC(aaMsg(2661, "Merging...", False), Schema.nRows, Schema.nRows, "")

        ' The new columns start just to the right of the primary sheet's last column and span rows
        ' 1 to nRows.
        Dim rngT = xlMakeRange(1, Schema.nCols + 1, Schema.nRows,
                                          Schema.nCols + nColumns)

        Schema.Range(rngT).Value = TempCol
        Dim col1 As String
        For i = 1 To nColumns
            If (coltypes(i) = 3) Then
                col1 = xlMakeRange(1, Schema.nCols + i, Schema.nRows, Schema.nCols + i)
                Schema.Range(col1).NumberFormat = xlaDateFormat
            End If
        Next i

        Join = True
    End Function

    Function GroupStartRow(g As Integer) As Integer
        GroupStartRow = KeyIndex(g)
    End Function

    Function GroupKey(g As Integer) As String
        GroupKey = ""
        For c = 1 To GroupColumns.nKeys
            ' Values are joined with no separator, so keys "A","BC" and "AB","C" give the same
            ' string.
            GroupKey = GroupKey & keyCells(GroupStartRow(g), c)
        Next c
    End Function

    Function GroupKeyValueList(g As Integer) As String
        GroupKeyValueList = ""
        For c = 1 To GroupColumns.nKeys
            ' Row 1 of keyCells supplies the names, giving one "header=value" line per key.
            GroupKeyValueList = GroupKeyValueList & keyCells(1, c) & "=" & keyCells(GroupStartRow(g), c) & vbLf
        Next c
    End Function
    Function GroupRowCount(g As Integer) As Integer
        If (g < nGroups) Then
            ' With nRows 10 and start rows 2, 5 and 9, the groups hold 3, 4 and 2 rows.
            GroupRowCount = KeyIndex(g + 1) - KeyIndex(g)
        Else
            GroupRowCount = Schema.nRows - KeyIndex(g) + 1
        End If
    End Function
    Function GroupRange(g As Integer) As String
        Dim r1 = GroupStartRow(g)
        Dim r2 = r1 + GroupRowCount(g) - 1
        GroupRange = xlMakeRange(r1, 1, r2, Schema.nCols)
    End Function
    Sub UpdateIndex(g As Integer, n As Integer)
        ' Only the groups after g move; g keeps its start row, so its GroupRowCount grows or
        ' shrinks by n.
        For i = g + 1 To nGroups
            KeyIndex(i) = KeyIndex(i) + n
        Next i
    End Sub
End Class
