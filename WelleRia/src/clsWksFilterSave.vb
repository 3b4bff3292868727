' Saves the active sheet's AutoFilter criteria and then removes the filter when constructed, so
' RestoreFilters can later reapply them to the same range. The constructor and RestoreFilters
' share the saved array, the range address and the success flag. Both act on whichever sheet is
' active when they run, so the same sheet must be active for both calls.
Imports Microsoft.Office.Interop

Friend Class clsWksFilterSave

    Private filterArraySave(,) As Object
    Private filterRangeAddressSave As String
    Private bFilterSaved As Boolean = False

    Public Sub New()

        'constructor uses current active reg data at time of instantiation

        Dim nFilter As Integer
        Dim oFilter As Excel.Filter
        Dim oFilters As Excel.Filters
        Dim oAutofilter As Excel.AutoFilter

        bFilterSaved = False 'initialise to calling routine

        Dim oWks As Excel.Worksheet = AddinModule.ExcelApp.ActiveSheet

        Try

            ' If there is no AutoFilter, or any exception is raised before the flag is set,
            ' bFilterSaved stays False and RestoreFilters does nothing.
            If oWks.AutoFilter Is Nothing Then Exit Sub

            'save visible filters
            oAutofilter = oWks.AutoFilter
            filterRangeAddressSave = oAutofilter.Range.Address
            oFilters = oAutofilter.Filters
            ' Rows run from 0 to Count, so filter n sits at row n to match Excel's 1-based field
            ' index; row 0 and column 0 are unused.
            ReDim filterArraySave(oFilters.Count, 3)

            For nFilter = 1 To oFilters.Count
                oFilter = oFilters.Item(nFilter)
                If oFilter.On = True Then
                    filterArraySave(nFilter, 1) = oFilter.Criteria1
                    ' The operator and second criterion are stored only when the operator is
                    ' nonzero; otherwise they stay Nothing.
                    If oFilter.Operator <> Nothing Then
                        filterArraySave(nFilter, 2) = oFilter.Operator
                        filterArraySave(nFilter, 3) = oFilter.Criteria2
                    End If
                End If
                oFilter = Nothing
            Next nFilter

            oFilters = Nothing
            oAutofilter = Nothing

            bFilterSaved = True 'indicate to calling routine that array successfully created

            oWks.AutoFilterMode = False

        Catch ex As Exception

        End Try

    End Sub

    Public Sub RestoreFilters()

        Dim oWks As Excel.Worksheet
        Dim nFilter As Integer

        'if no data stored
        If bFilterSaved = False Then Exit Sub

        Try

            oWks = AddinModule.ExcelApp.ActiveSheet

            oWks.AutoFilterMode = False

            'output filter array
            For nFilter = 1 To UBound(filterArraySave)
                If filterArraySave(nFilter, 1) IsNot Nothing Then
                    ' CBool of an unset operator (Nothing) is False, so a filter saved with one
                    ' criterion is reapplied with Criteria1 alone under xlAnd.
                    If CBool(filterArraySave(nFilter, 2)) = True Then
                        oWks.Range(filterRangeAddressSave).AutoFilter(nFilter, filterArraySave(nFilter, 1), CInt(filterArraySave(nFilter, 2)), filterArraySave(nFilter, 3))
                    Else
                        oWks.Range(filterRangeAddressSave).AutoFilter(nFilter, filterArraySave(nFilter, 1), Excel.XlAutoFilterOperator.xlAnd)
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
