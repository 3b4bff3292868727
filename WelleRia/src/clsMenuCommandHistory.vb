''' <summary>
''' Keeps up to eight recent menu commands, newest first, as caption and parameter pairs in slots 1
''' to Count. New loads them from the CommandHistory registry section and Dispose writes them back,
''' so changes persist only if Dispose runs. Add puts a command on top and sets bChanged so the
''' history menu is rebuilt.
''' </summary>
Class clsMenuCommandHistory

    Public Count As Integer
    Public Captions(8) As String
    Public Params(8) As String

    Public bChanged As Boolean

    Public Sub New()

        Dim i As Integer

        Count = CInt(modRegistryUtils.GetRegistrySetting("CommandHistory", "n", 0, -2147483647, ""))
        If Count = 0 Then Exit Sub

        For i = 1 To Count
            Captions(i) = CStr(modRegistryUtils.GetRegistrySetting("CommandHistory", "Caption" & CStr(i), "", -2147483647, ""))
            Params(i) = CStr(modRegistryUtils.GetRegistrySetting("CommandHistory", "Param" & CStr(i), "", -2147483647, ""))
        Next i

        bChanged = True ' so that the history menu will get initialised

    End Sub

    Public Sub Dispose()

        Dim i As Integer

        modRegistryUtils.SaveRegistrySetting("CommandHistory", "n", Count, -2147483647)
        Count = CInt(modConversionUtils.jwVal(CStr(modRegistryUtils.GetRegistrySetting("CommandHistory", "n", 0, -2147483647, ""))))
        For i = 1 To Count
            modRegistryUtils. _
                SaveRegistrySetting("CommandHistory", "Caption" & CStr(i), Captions(i), -2147483647)
            modRegistryUtils. _
                SaveRegistrySetting("CommandHistory", "Param" & CStr(i), Params(i), -2147483647)
        Next i

    End Sub

    Public Sub Add(ByVal Caption As String, ByVal Param As String)

        Dim i As Integer
        Dim j As Integer
        Dim Str As String

        ' Stripping the "Last Command: " prefix lets the caption match its stored entry, so a
        ' repeated command is moved to the top rather than listed twice.
        Str = Replace(Caption, "Last Command: ", "")
        For i = 1 To Count
            If Captions(i) = Str Then
                For j = i To Count - 1
                    Captions(j) = Captions(j + 1)
                    Params(j) = Params(j + 1)
                Next j
                Count = Count - 1
            End If
        Next i

        ' Shifts each entry down one slot, starting from the bottom so nothing is overwritten
        ' first; when Count is 8 the i <= 8 test drops the entry in slot 8, whose place slot 7
        ' takes.
        For i = Count + 1 To 2 Step -1
            If i <= 8 Then
                Captions(i) = Captions(i - 1)
                Params(i) = Params(i - 1)
            End If
        Next i
        If Count < 8 Then Count = Count + 1
        Captions(1) = Str
        Params(1) = Param
        bChanged = True

    End Sub

End Class
