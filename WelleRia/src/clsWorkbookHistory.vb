' Keeps an in-memory list of recently used workbook paths and mirrors it to the "WorkbookHistory"
' registry section under the current user. The constructor reads the size limit and then loads the
' stored entries. SaveItems wipes the section and writes the list back, cut to that limit. Add
' puts a path at the front of the list, and the rest of the class reads, edits or prunes entries
' by their 1-based position, keeping nFavorites and nAutoOpen alongside Items in the load, remove
' and cleanup paths.
Imports System.IO
Imports System.IO.StringReader
Imports System.Globalization

Class clsWorkbookHistory
    ''' <summary>
    ''' Upper bound on how many entries SaveItems writes, read from the registry value "max" with a
    ''' default of 25.
    ''' </summary>
    Private xlaMaxHistory As Integer
    ''' <summary>
    ''' 1-based Collection of clsWorkbookHistoryItem; after Add runs, the newest entry sits at index
    ''' 1.
    ''' </summary>
    Public Items As New Collection
    ''' <summary>
    ''' Count of loaded entries whose Favorite value is nonzero; nAutoOpen does the same for
    ''' AutoOpen.
    ''' </summary>
    Public nFavorites As Integer
    Public nAutoOpen As Integer
    Private nOriginalItems As Integer

    Public Sub New()
        xlaMaxHistory = jwVal(GetRegistrySetting("WorkbookHistory", "max", 25, HKEY_CURRENT_USER, ""))
        LoadItems()
    End Sub

    Private Sub Dispose()
        SaveItems()
    End Sub 'Dispose

    ''' <summary>
    ''' Rereads only the limit; the loaded entries stay as they are.
    ''' </summary>
    Public Sub Refresh()
        xlaMaxHistory = jwVal(GetRegistrySetting("WorkbookHistory", "max", 25, HKEY_CURRENT_USER, ""))
    End Sub 'Refresh

    Public Sub LoadItems()
        Dim i As Integer
        Dim itm As clsWorkbookHistoryItem
        Dim dtstr As String
        ' Clearing first also zeroes both counters, so a repeated load does not add to the old
        ' counts.
        RemoveItems()
        Dim nHist As Integer = jwVal(GetRegistrySetting("WorkbookHistory", "n", 0, HKEY_CURRENT_USER, ""))
        Dim CultureName As String
        ' Dates are parsed with the culture name that SaveItems stored beside them, so a day/month
        ' order written under one culture is read back the same way; with no stored name, the
        ' current culture is used.
        CultureName = GetRegistrySetting("WorkbookHistory", "CultureName", CultureInfo.CurrentCulture.Name, HKEY_CURRENT_USER, "")
        Dim HistoryCulture As New CultureInfo(CultureName)
        nFavorites = 0
        ' With zero stored entries the list stays empty.
        If nHist = 0 Then Exit Sub
        For i = 1 To nHist
            itm = New clsWorkbookHistoryItem
            itm.path = GetRegistrySetting("WorkbookHistory", "Path" & i, "", HKEY_CURRENT_USER, "")
            ' An empty or unparsable date becomes jwToDateDefault instead of aborting the whole
            ' load.
            Try
                dtstr = GetRegistrySetting("WorkbookHistory", "Date" & i, "", HKEY_CURRENT_USER, "")
                itm.dt = DateTime.Parse(dtstr, HistoryCulture)
            Catch ex As Exception
                itm.dt = jwToDateDefault
            End Try
            itm.Favorite = jwVal(GetRegistrySetting("WorkbookHistory", "Favorite" & i, "", HKEY_CURRENT_USER, ""))
            ' Any nonzero stored value counts as set, both here and for AutoOpen.
            If itm.Favorite Then nFavorites = nFavorites + 1
            itm.AutoOpen = jwVal(GetRegistrySetting("WorkbookHistory", "AutoOpen" & i, "", HKEY_CURRENT_USER, ""))
            If itm.AutoOpen Then nAutoOpen = nAutoOpen + 1
            itm.Category = GetRegistrySetting("WorkbookHistory", "Category" & i, "", HKEY_CURRENT_USER, "")
            itm.User = GetRegistrySetting("WorkbookHistory", "User" & i, "", HKEY_CURRENT_USER, "")
            itm.Machine = GetRegistrySetting("WorkbookHistory", "Machine" & i, "", HKEY_CURRENT_USER, "")
            itm.Domain = GetRegistrySetting("WorkbookHistory", "Domain" & i, "", HKEY_CURRENT_USER, "")
            Items.Add(itm)
        Next
        nOriginalItems = nHist
    End Sub 'LoadItems
    Public Sub SaveItems()
        Dim itm As clsWorkbookHistoryItem
        Dim i As Integer
        Dim nHist As Integer = Items.Count
        On Error Resume Next
        If Err.Number Then Exit Sub
        On Error GoTo 0
        ' For example, with 30 entries and a limit of 25, only indexes 1 to 25 are written, which
        ' are the newest when Add built the list.
        If nHist > xlaMaxHistory Then
            nHist = xlaMaxHistory
        End If
        On Error Resume Next
        ' Deleting the whole section first removes keys with higher indexes left over from a
        ' longer earlier list; any error here is ignored.
        DeleteRegistrySettingSection("WorkbookHistory", HKEY_CURRENT_USER)
        On Error GoTo 0
        For i = 1 To nHist
            itm = Items.Item(i)
            SaveRegistrySetting("WorkbookHistory", "Path" & i, itm.path, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "Date" & i, itm.dt, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "Favorite" & i, itm.Favorite, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "AutoOpen" & i, itm.AutoOpen, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "Category" & i, itm.Category, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "User" & i, itm.User, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "Machine" & i, itm.Machine, HKEY_CURRENT_USER)
            SaveRegistrySetting("WorkbookHistory", "Domain" & i, itm.Domain, HKEY_CURRENT_USER)
        Next
        ' "n" is the count LoadItems loops over. "max" and "CultureName" are written again because
        ' the section was deleted above.
        SaveRegistrySetting("WorkbookHistory", "n", nHist, HKEY_CURRENT_USER)
        SaveRegistrySetting("WorkbookHistory", "max", xlaMaxHistory, HKEY_CURRENT_USER)
        SaveRegistrySetting("WorkbookHistory", "CultureName", CultureInfo.CurrentCulture.Name, HKEY_CURRENT_USER)
    End Sub 'SaveItems

    Public Sub RemoveItems()
        Do While Items.Count > 0
            Items.Remove(1)
        Loop
        nFavorites = 0
        nAutoOpen = 0
    End Sub
    ''' <summary>
    ''' Adjusts the counters from the entry's flags before removing it, so they keep matching the
    ''' remaining entries.
    ''' </summary>
    Public Sub RemoveItem(i As Integer)
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        If itm.AutoOpen Then
            nAutoOpen = nAutoOpen - 1
        End If
        If itm.Favorite Then
            nFavorites = nFavorites - 1
        End If
        Items.Remove(i)
    End Sub
    Public Function Count() As Integer
        Count = Items.Count
    End Function
    Public Function FaveCount() As Integer
        FaveCount = nFavorites
    End Function
    Public Function path(i As Integer) As String
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        path = itm.path
    End Function
    Public Function dt(i As Integer) As Date
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        dt = itm.dt
    End Function
    Public Function User(i As Integer) As String
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        User = itm.User
    End Function
    Public Function Favorite(i As Integer) As Integer
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        Favorite = itm.Favorite
    End Function
    Public Sub SetFavorite(i As Integer, n As Integer)
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        itm.Favorite = n
    End Sub
    Public Function AutoOpen(i As Integer) As Integer
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        AutoOpen = itm.AutoOpen
    End Function
    Public Sub SetAutoOpen(i As Integer, n As Integer)
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        itm.AutoOpen = n
    End Sub

    Public Function AutoOpenCount() As Integer
        AutoOpenCount = nAutoOpen
    End Function
    Public Function Category(i As Integer) As String
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        Category = itm.Category
    End Function
    Public Sub SetCategory(i As Integer, n As String)
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        itm.Category = n
    End Sub
    Public Function Machine(i As Integer) As String
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        Machine = itm.Machine
    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first entry whose path equals the argument, or 0 when none
    ''' does.
    ''' </summary>
    Public Function GetItemByPath(path As String) As Integer
        Dim i As Integer
        Dim itm As clsWorkbookHistoryItem
        For i = 1 To Items.Count
            itm = Items.Item(i)
            If itm.path = path Then
                GetItemByPath = i
                Exit Function
            End If
        Next
        GetItemByPath = 0
    End Function


    Public Function Domain(i As Integer) As String
        Dim itm As clsWorkbookHistoryItem
        itm = Items.Item(i)
        Domain = itm.Domain
    End Function
    ''' <summary>
    ''' Records a use of a workbook: an empty path is ignored, and an existing entry for the same
    ''' path is replaced by a new one at the front.
    ''' </summary>
    Public Sub Add(pth As String, dt As Date, Usr As String, Mach As String, Dom As String)
        On Error Resume Next
        If pth = "" Then Exit Sub
        Dim i As Integer
        Dim itm As clsWorkbookHistoryItem
        Dim f As Integer = 0
        Dim ao As Integer = 0
        Dim Cat As String = ""
        ' Only the first matching entry is taken out. Its favorite, auto-open and category values
        ' carry over to the new entry, so the counters stay correct without adjustment.
        For i = 1 To Items.Count
            If path(i) = pth Then
                itm = Items.Item(i)
                f = itm.Favorite
                ao = itm.AutoOpen
                Cat = itm.Category
                Items.Remove(i)
                Exit For
            End If
        Next
        itm = New clsWorkbookHistoryItem
        itm.path = pth
        itm.dt = dt
        itm.User = Usr
        itm.Machine = Mach
        itm.Domain = Dom
        itm.Favorite = f
        itm.AutoOpen = ao
        itm.Category = Cat
        ' Inserting before index 1 makes the new entry the newest; the plain Add covers the empty
        ' collection, where index 1 does not exist yet.
        If Items.Count Then
            Items.Add(itm, , 1)
        Else
            Items.Add(itm)
        End If
    End Sub
    ''' <summary>
    ''' Drops entries whose file no longer exists, along with entries whose path was already empty,
    ''' and lowers the counters for the removed entries.
    ''' </summary>
    Public Sub CleanUp()
        Dim i As Integer
        Dim n As Integer
        Dim itm As clsWorkbookHistoryItem
        n = Items.Count
        For i = 1 To n
            itm = Items.Item(i)
            ' First pass only blanks the paths, because removing items inside this loop would
            ' shift the indexes it is stepping through.
            If Not modFileSystemUtils.isFile(itm.path) Then
                itm.path = ""
            End If
        Next
        ' Removes one blank entry per pass and rescans from the start. A pass that finds nothing
        ' ends with i = n + 1, which stops the loop. For example, for [a, "", b, ""], pass 1
        ' removes index 2, pass 2 (n = 3) removes index 3, and pass 3 (n = 2) finds nothing and
        ' ends with i = 3. An empty list stops at once with i = 1 and n = 0.
        Do
            n = Items.Count
            For i = 1 To n
                itm = Items.Item(i)
                If itm.path = "" Then
                    If itm.AutoOpen Then
                        nAutoOpen = nAutoOpen - 1
                    End If
                    If itm.Favorite Then
                        nFavorites = nFavorites - 1
                    End If
                    Items.Remove(i)
                    Exit For
                End If
            Next
        Loop While i <= n
    End Sub

End Class
