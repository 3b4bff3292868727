Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop

''' <summary>
''' Keys use slots 1 to nKeys of seven-slot arrays. Slot 0 is never used, so at most six keys fit.
''' </summary>
Friend Class clsSortColumns
    Private mKeyNames(6) As String  'nvs, the key field names
    Private mColumnNo(6) As Integer 'nvs,the ordinal no of the key columns (relative to 1)
    Private mNewColumnNo(6) As Integer
    Private mOrders(6) As Integer   'nvs,ascending or descending order
    Private mKeyValues(6) As Object 'vars,the values of the key columns
    Public bRelaxedCompare As Boolean = False
    Public bFirstCompareError As Boolean = False
    Public LastError As String = ""  'nvs,if the last operation on this object returned an error, the error message is here
    Public nKeys As Integer     'no of sort keys in the sort request (total)

    'CONTRACT WITH caller********************************************************************
    '-if this sort request is derived from sorting a clsData object, the caller may need to
    ' obtain a values array of what was loaded
    Public cells As Object '              (internal and caller use)
    Public nGroups As Integer '           (caller use)
    'these must be set/managed by client, and are read/write for internal/external use****************
    Public bEof As Boolean '              (caller use)
    Public nRows As Integer '             (client use)
    '****************************************************************************************
    Public Sub Clear()          'nvs,clear the keys from the object
        ' Only the count and flags are reset. Names, columns, orders, values and LastError stay
        ' until overwritten.
        nKeys = 0
        bRelaxedCompare = False
        bFirstCompareError = False
    End Sub
    Public Sub Add(ByVal c As Integer, Optional ByVal Ordr As Integer = 1, Optional ByVal value As String = "", Optional ByVal nm As String = "") 'nvs,add a sortkey specification to this object
        ' A column of zero or less is ignored; AddEx accepts any column. A seventh key indexes
        ' past the arrays.
        If c > 0 Then
            nKeys = nKeys + 1
            mColumnNo(nKeys) = c
            mKeyNames(nKeys) = nm
            mOrders(nKeys) = Ordr
            mKeyValues(nKeys) = value
        End If
    End Sub
    Public Sub AddEx(ByVal c As Integer, Optional ByVal Ordr As Integer = 1, Optional ByVal value As String = "", Optional ByVal nm As String = "") 'nvs,add a sortkey specification to this object
        nKeys = nKeys + 1
        mColumnNo(nKeys) = c
        mKeyNames(nKeys) = nm
        mOrders(nKeys) = Ordr
        mKeyValues(nKeys) = value
    End Sub
    Public Function Compare(ByVal sKeys As clsSortColumns, Optional ByVal bSSD As Boolean = False) As Integer 'nvs,return -1 if the this sortkeys is less the sortkeys in the argument,
        On Error GoTo eh                                                            ' 0 if equal, 1 if greater
        ' With bSSD and exactly three keys this is an equality test, not an ordering. It returns 0
        ' only when keys 1 and 2 match and key 3 differs; full equality, or a difference in key 1
        ' or 2, gives 1.
        If bSSD And nKeys = 3 Then
            If jwCompare(mKeyValues(1), sKeys.KeyValues(1)) = 0 And jwCompare(mKeyValues(2), sKeys.KeyValues(2)) = 0 Then
                If jwCompare(mKeyValues(3), sKeys.KeyValues(3)) = 0 Then
                    Compare = 1
                Else
                    Compare = 0
                End If
            Else
                Compare = 1
            End If
            Exit Function
        End If
        Dim c As Integer
        For c = 1 To nKeys
            Dim rtn As Integer
            rtn = jwCompare(mKeyValues(c), sKeys.KeyValues(c))
            If rtn Then
                Compare = rtn
                Exit Function
            End If
        Next c
        Compare = 0
        Exit Function
eh:
        ' Only the first failure per object shows a message; Clear re-arms it. The function then
        ' returns 0, so the rows count as equal.
        If Not bFirstCompareError Then
            bFirstCompareError = True
            MsgBoxDebugPrint(aaMsg(3193, "Unexpected cell value(s) were encountered while sorting/grouping internally. To correct this potential problem, try removing any out of the ordinary or unnecessary blank values from the sort/group columns.", False), MsgBoxStyle.Exclamation, Nothing)
        End If
    End Function
    Private Sub adjustStringForCompare(ByRef v1 As String)
        Try
            v1 = v1.Replace("'", "").Replace("-", "").Trim
        Catch ex As Exception
            LastError = ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Nothing sorts before any value, and two Nothings are equal. Without relaxed matching,
    ''' strings sort after any non-string value. Any exception counts as equal (0) and leaves its
    ''' message in LastError. Callers use only the sign of the result.
    ''' </summary>
    Private Function jwCompare(ByVal v1 As Object, ByVal v2 As Object, Optional ByVal ty As CompareMethod = vbTextCompare) As Integer
        Dim s As String
        If v1 Is Nothing Then
            If v2 Is Nothing Then
                jwCompare = 0
            Else
                jwCompare = -1
            End If
        ElseIf v2 Is Nothing Then
            jwCompare = 1
        ElseIf bRelaxedCompare Then

            s = v1.ToString & "-" & v2.ToString
            Try
                ' The stripped text is written back into v1 and v2, so "O'Neil-Smith " and
                ' "oneilsmith" compare equal.
                If VarType(v1) = vbString Then adjustStringForCompare(v1)
                If VarType(v2) = vbString Then adjustStringForCompare(v2)

                If VarType(v1) = vbString Then
                    If VarType(v2) = vbString Then
                        jwCompare = CInt(String.Compare(v1, v2, True))
                    Else
                        jwCompare = 1
                    End If
                ElseIf v1 > v2 Then
                    jwCompare = 1
                ElseIf v1 < v2 Then
                    jwCompare = -1
                Else
                    jwCompare = 0
                End If
            Catch ex As Exception
                jwCompare = 0
                LastError = ex.Message
            End Try
        Else
            Try
                If VarType(v1) = vbString Then
                    If VarType(v2) = vbString Then
                        jwCompare = CInt(String.Compare(v1, v2, ty = vbTextCompare))
                    Else
                        jwCompare = 1
                    End If
                Else
                    If VarType(v2) = vbString Then
                        jwCompare = -1
                    Else
                        If v1 > v2 Then
                            jwCompare = 1
                        ElseIf v1 < v2 Then
                            jwCompare = -1
                        Else
                            jwCompare = 0
                        End If
                    End If
                End If
            Catch ex As Exception
                jwCompare = 0
                LastError = ex.Message
            End Try
        End If
    End Function
    Public Function CompareKeysEX(ByVal Key1 As Object, ByVal Key2 As Object, ByVal aSSD() As Integer) As Integer
        Dim c As Integer
        On Error GoTo eh
        ' Set first so that an early exit and an error both report 1. The result is 0 only when
        ' every key flagged 0 in aSSD is equal and every other key differs.
        CompareKeysEX = 1
        For c = 1 To nKeys
            If aSSD(c) = 0 Then
                ' if order = ascending then
                If Key1(c) <> Key2(c) Then Exit Function
            Else
                If Key1(c) = Key2(c) Then Exit Function
            End If
        Next c
        CompareKeysEX = 0
        Exit Function
eh:
        MsgBoxDebugPrint(aaMsg(3193, "Unexpected cell value(s) were encountered while sorting/grouping internally. To correct this potential problem, try removing any out of the ordinary or unnecessary blank values from the sort/group columns.", False) & vbLf & Err.Description, MsgBoxStyle.Exclamation, Nothing)
    End Function
    Public Function CompareKeys(ByVal Key1 As Object, ByVal Key2 As Object, Optional ByVal bSSD As Boolean = False, Optional ByVal nK As Integer = 0) As Integer 'nvs,return -1 if this sortkeys is less than the sortkeys in the argument,
        Dim c As Integer, nk1 As Integer           ' 0 if equal, 1 if greater
        ' A nonzero nK overrides nKeys.
        If nK = 0 Then nk1 = nKeys Else nk1 = nK
        On Error GoTo eh
        ' Same three-key rule as Compare: 0 only when keys 1 and 2 match and key 3 differs, 1
        ' otherwise.
        If bSSD And nk1 = 3 Then
            If jwCompare(Key1(1), Key2(1)) = 0 And jwCompare(Key1(2), Key2(2)) = 0 Then
                If jwCompare(Key1(3), Key2(3)) = 0 Then
                    CompareKeys = 1
                Else
                    CompareKeys = 0
                End If
            Else
                CompareKeys = 1
            End If
            Exit Function
        End If
        For c = 1 To nk1
            CompareKeys = jwCompare(Key1(c), Key2(c))
            If CompareKeys Then Exit Function
        Next c
        CompareKeys = 0
        Exit Function
eh:
        ' A message is shown on every failure here. The result is whatever was last assigned, or 0
        ' if nothing was.
        MsgBoxDebugPrint(aaMsg(3193, "Unexpected cell value(s) were encountered while sorting/grouping internally. To correct this potential problem, try removing any out of the ordinary or unnecessary blank values from the sort/group columns.", False) & vbLf & Err.Description, MsgBoxStyle.Exclamation, Nothing)
    End Function
    Public Function CompareRowKeys(ByVal r1 As Integer, ByVal r2 As Integer) As Integer 'nvs,compare the sortkeys given two different rowingids
        ' k1 and k2 hold slots 0 to 3 only, so this works while nKeys is at most three. LoadKey
        ' also overwrites mKeyValues, so afterwards KeyValues holds the values of row r2.
        Dim k1(3) As Object, k2(3) As Object
        LoadKey(k1, r1)
        LoadKey(k2, r2)
        CompareRowKeys = CompareKeys(k1, k2)
    End Function
    Public Sub LoadKeys(ByRef Keys As Object, ByVal r As Integer, ByRef kCells As Object) 'vars,dig into the argument (rowingid) and obtain and stash the needed clsSortColumns for that rowingid in the sortcolumns layer array
        Dim c As Integer
        For c = 1 To nKeys
            ' Fills both the caller's array and this object's key values.
            Keys(c) = kCells(r, c)
            mKeyValues(c) = kCells(r, c)
        Next c
    End Sub
    Public Sub LoadKey(ByRef Keys As Object, ByVal r As Integer, Optional nK As Integer = 0, Optional ByVal bNormalize As Boolean = False)
        'vars,this procedure takes a rowingid, and loads a list key values (not clsSortColumnss) from the row into the keys array
        Dim z As Integer, nK1 As Integer
        If nK > 0 Then nK1 = nK Else nK1 = nKeys
        For z = 1 To nK1
            ' Load and LoadKey index cells by sheet column number. LoadKeyCells fills cells by key
            ' position, and LoadKeys and CompareKeyValueList read it that way. cells must have the
            ' layout the calling method uses.
            Keys(z) = cells(r, mColumnNo(z))
            If bNormalize Then Keys(z) = KeyNormalize(Keys(z))
            mKeyValues(z) = Keys(z)
        Next z
    End Sub
    ''' <summary>
    ''' Upper-cases the text, drops spaces and the listed punctuation, and keeps every other
    ''' character. Empty or Nothing gives "". A number arrives as its text: "ab-c 1." becomes "ABC1"
    ''' and 12.5 becomes "125".
    ''' </summary>
    Public Function KeyNormalize(ByVal txt As String) As Object 'nvs,this function upper-cases the argument and removes its spaces and punctuation characters. The remaining chars are then concatenated to form the returned value
        If txt = "" Then
            KeyNormalize = ""
            Exit Function
        End If
        txt = Replace(txt.ToUpper, " ", "")
        Dim l As Integer, c As Integer, res As String, ch As String
        l = Len(txt)
        res = ""
        For c = 1 To l
            ch = Mid(txt, c, 1)
            Select Case ch
                Case "A" To "Z", "0" To "9"
                    res = res & ch
                ' These characters match a Case with no body, so they are dropped.
                Case "+", "-", "/", "?", ",", ".", "<", ">", ";", ":", "'", """", _
                    "[", "]", "{", "}", "\", "|", "=", "_", "(", ")", "&", _
                    "^", "%", "$", "#", "@", "!", "~", "`"
                Case Else
                    res = res & ch
            End Select
        Next c
        KeyNormalize = res
    End Function
    Public Sub Load(ByVal r As Integer) 'vars,dig into the argument (rowingid) and obtain and stash the needed clsSortColumns for that rowingid in the sortcolumns layer array
        ' Past the last row only bEof is set, and the key values keep their previous contents.
        ' Nothing here resets bEof.
        If r > nRows Then
            bEof = True
            Exit Sub
        End If
        Dim c As Integer
        For c = 1 To nKeys
            mKeyValues(c) = cells(r, mColumnNo(c))
        Next
    End Sub
    Public Sub LoadKeyCells(ByVal oSchema As clsWorksheetSchema)
        If nKeys <= 0 Then Exit Sub
        ' Rows run 1 to nRows and key positions 1 to nKeys; row 0 and column 0 stay empty. Columns
        ' are found by key name, so KeyNames must be set, not only ColumnNo.
        cells = New Object(oSchema.nRows, nKeys) {}
        Dim arr As Object
        Dim n As Integer, k As Integer, rng As String
        For k = 1 To nKeys
            rng = xlMakeColumnRange(oSchema.ColumnNumber(mKeyNames(k), True), 1, oSchema.nRows)
            ' A one-column range of several cells gives a 1-based two-dimensional array, hence the
            ' second index of 1; a single cell gives its value alone.
            arr = oSchema.Sheet.Range(rng).Value
            For n = 1 To oSchema.nRows
                If IsArray(arr) Then cells(n, k) = arr(n, 1) Else cells(n, k) = arr
            Next n
        Next k
    End Sub
    Public Sub CopyKeys(ByVal Key1 As Object, ByVal Key2 As Object, Optional ByVal nK As Integer = 0)
        Dim c As Integer, nk1 As Integer
        If nK = 0 Then nk1 = nKeys Else nk1 = nK
        On Error GoTo eh
        For c = 1 To nk1
            Key2(c) = Key1(c)
        Next c
        Exit Sub
eh:
        MsgBoxDebugPrint(aaMsg(3193, "Unexpected cell value(s) were encountered while sorting/grouping internally. To correct this potential problem, try removing any out of the ordinary or unnecessary blank values from the sort/group columns.", False), MsgBoxStyle.Exclamation, Nothing)
    End Sub
    Public Sub Copy(ByVal Key2 As clsSortColumns) 'nvs,copy the values of the invoking object into the argument
        Dim c As Integer
        On Error GoTo eh
        For c = 1 To nKeys
            Key2.KeyValues(c) = mKeyValues(c)
        Next c
        Exit Sub
eh:
        MsgBoxDebugPrint(aaMsg(3193, "Unexpected cell value(s) were encountered while sorting/grouping internally. To correct this potential problem, try removing any out of the ordinary or unnecessary blank values from the sort/group columns.", False), MsgBoxStyle.Exclamation, Nothing)
    End Sub
    Public Function FieldList(ByVal Separ As String, ByVal Schema As clsWorksheetSchema, Optional ByVal bIncludeOrder As Boolean = True) As String 'nvs,build and return a string listing the keyfields for this object
        Dim c As Integer
        Dim Fields As String
        Fields = ""
        For c = 1 To nKeys
            ' With Separ "," this gives e.g. "Region /Ascending, Year /Descending". A space always
            ' follows Separ.
            If bIncludeOrder Then Fields = Fields & Schema.ColumnName(mColumnNo(c), False) & " /" & Order(c) Else Fields = Fields & Schema.ColumnName(mColumnNo(c), False)
            If c < nKeys Then Fields = Fields & Separ & " "
        Next c
        FieldList = Fields
    End Function
    Public Function KeyFieldValueList(Optional ByVal Separ As String = ",") As String   'nvs,build and return a string consisting of the name=value pairs of each sortcolumns
        Dim C As Integer
        Dim txt As String
        txt = ""
        For C = 1 To nKeys
            ' Gives e.g. "Region=East, Year=2020" with the default separator.
            txt = txt & mKeyNames(C) & "=" & mKeyValues(C)
            If C < nKeys Then txt = txt & Separ & " "
        Next C
        KeyFieldValueList = txt
    End Function
    Public Function CompareKeyValueList(ByVal r As Integer) As Integer 'nvs,compare the keyvalues list built with kvList() with the values of the dataset at the given rowingid
        Dim c As Integer, n As Integer
        For n = 1 To nKeys
            ' Reads cells by key position and compares the stored values against the cell as text.
            c = jwCompare(mKeyValues(n), CStr(cells(r, n)))
            If c Then
                CompareKeyValueList = c
                Exit Function
            End If
        Next n
        CompareKeyValueList = 0
    End Function
    Public Function ParseKeyFieldValueList(ByVal kvList As String, ByVal oSchema As clsWorksheetSchema) As Integer 'nvs,parse the string into its constituant field=value pairs,
        Dim parts() As String, Count As Integer, s As String      'store them in the sortcolumns sort columns array()
        Dim c As Integer
        parts = modStringUtils.ParseString(kvList, ",", 6)
        ' The first part is read as the number of pairs, so the list must start with that count;
        ' KeyFieldValueList does not write one. The count must not exceed six.
        Count = CInt(jwVal(parts(0)))
        Dim tNames(6) As String, tValues(6) As Object
        For c = 1 To Count
            s = parts(c)
            ' EXCEPTION:  several of the rawrecords (rowingids) may be modified to
            ' incorporate new field.  These fields probably don' exist in the dataset
            ' at this time (during a rebuild),
            SplitNVP(s, "=", tNames(c), tValues(c))
            tNames(c) = AllTrim(tNames(c))
            ' load these values as KeyNames only if they really exist in this sheet
            ' since the rebuild just now, the rowingid may have negotiated additional
            ' columns (that were not there when the sorted rawrecord was recorded)



            If oSchema.ColumnNumber(tNames(c), True) <= 0 Then ParseKeyFieldValueList = 0 : Exit Function
        Next c
        For c = 1 To 6
            mKeyNames(c) = ""
            mKeyValues(c) = ""
        Next c
        For c = 1 To Count
            mKeyNames(c) = tNames(c)
            mKeyValues(c) = tValues(c)
        Next c
        nKeys = Count
        ParseKeyFieldValueList = Count
    End Function
    Public Function FieldValueList(ByVal Separ As String, ByVal Keys As Object, ByVal Schema As clsWorksheetSchema) As String 'nvs,build and return a string listing the columns for this object
        Dim c As Integer
        Dim Fields As String
        Fields = ""
        For c = 1 To nKeys
            Fields = Fields & mKeyNames(c) & "=" & Keys(c)
            If c < nKeys Then Fields = Fields & Separ & " "
        Next c
        FieldValueList = Fields
    End Function
    Public Function vArray() 'vars,build an array from the columnref variables and return it
        ' Slot 0 stays empty; slots 1 to nKeys hold column numbers.
        Dim c As Integer, vArr(nKeys) As Object
        For c = 1 To nKeys
            vArr(c) = mColumnNo(c)
        Next c
        vArray = vArr
    End Function
    Public Function KeysCompatible(ByVal pSchema As clsWorksheetSchema, ByVal sSchema As clsWorksheetSchema) As Boolean 'nvs,compare key columnnames in this object with those present in the given schema object. It returns 0 if all the columnnames do not match.
        Dim c As Integer
        For c = 1 To nKeys
            ' Returns False as soon as one key column name is missing from sSchema. Returns True
            ' when there are no keys.
            If sSchema.ColumnNumber(pSchema.ColumnName(mColumnNo(c), False), True) = 0 Then KeysCompatible = False : Exit Function
        Next c
        KeysCompatible = True
    End Function
    Public Function CountKeys(ByVal nRows As Integer) As Integer
        'nvs,count the groups in the dataset beginning from rowingid #2. This function assumes that the append method for building this object is invoked correctly by the caller
        Dim c As Integer
        CountKeys = 0
        ' Counts changes between adjacent rows, so rows must already be sorted by these keys. For
        ' rows A, A, B, C there are two changes, plus one, giving 3. Zero or one row gives 1. The
        ' three-key limit of CompareRowKeys applies.
        For c = 1 To (nRows - 1)
            If CompareRowKeys(c, c + 1) Then CountKeys = CountKeys + 1
        Next c
        CountKeys = CountKeys + 1   'assume the last to be a unique key
    End Function
    'nvs,public procs for sorting
    Public Sub UpdateColumnNos()
        Dim c As Integer
        For c = 1 To nKeys
            ' NewColumnNo must be set for every key first; an unset slot copies 0.
            mColumnNo(c) = mNewColumnNo(c)
        Next c
    End Sub
    Public Function IsKey(ByVal c As Integer) As Integer
        Dim n As Integer
        For n = 1 To nKeys
            ' Returns the 1-based position of the first key on column c, or 0 if there is none.
            If mColumnNo(n) = c Then IsKey = n : Exit Function
        Next
        IsKey = 0
    End Function
    Public Function Order(ByVal i As Integer) As String
        ' Only 1 means ascending; any other value reads as Descending.
        If mOrders(i) = 1 Then Order = aaMsg(2696, "Ascending", False) Else Order = aaMsg(2697, "Descending", False)
    End Function
    'REMAINING IS ONLY METHODS TO PROVIDE AN INTERFACE TO PROPERTY DATA ITEMS*********************************
    Default Public Property KeyOrders(ByVal i As Integer) As Integer
        'i here is a reference to the sort key number to/from make assignments
        '  usage MyClsSortColumns.KeyOrders(2) = [order]
        '  usage y = MyClsSortColumns.KeyOrders(2)
        Get
            ' i may be 0 to 6 and is not checked against nKeys.
            KeyOrders = mOrders(i)
        End Get
        Set(ByVal Value As Integer)
            mOrders(i) = Value
        End Set
    End Property
    Public Property NewColumnNo(ByVal i As Integer) As Integer
        'i here is a reference to the sort key number to/from make assignments
        '  usage MyClsSortColumns.NewColumnNo(2) = [column index]
        '  usage y = MyClsSortColumns.NewColumnNo(2)
        Get
            NewColumnNo = mNewColumnNo(i)
        End Get
        Set(ByVal Value As Integer)
            mNewColumnNo(i) = Value
        End Set
    End Property
    Public Property ColumnNo(ByVal i As Integer) As Integer
        'i here is a reference to the sort key number to/from make assignments
        '  usage MyClsSortColumns.ColumnNo(2) = [column index]
        '  usage y = MyClsSortColumns.ColumnNo(2)
        Get
            ColumnNo = mColumnNo(i)
        End Get
        Set(ByVal Value As Integer)
            mColumnNo(i) = Value
        End Set
    End Property
    Public Property KeyValues(ByVal i As Integer) As Object
        'i here is a reference to the sort key number to/from make assignments
        '  usage MyClsSortColumns.KeyValues(2) = [valuevariant]
        '  usage y = MyClsSortColumns.KeyValues(2)
        Get
            KeyValues = mKeyValues(i)
        End Get
        Set(ByVal Value As Object)
            mKeyValues(i) = Value
        End Set
    End Property
    Public Property KeyNames(ByVal i As Integer) As String
        'i here is a reference to the sort key number to/from make assignments
        '  usage MyClsSortColumns.KeyNames(2) = [key field name]
        '  usage y = MyClsSortColumns.KeyNames(2)
        Get
            KeyNames = mKeyNames(i)
        End Get
        Set(ByVal Value As String)
            mKeyNames(i) = Value
        End Set
    End Property
    ' ********************************************************************************************
End Class
