''' <summary>
''' One menu entry. bPopup, bButton and bCombo decide which command bar reference Delete removes.
''' </summary>
Class clsMenuItem

    Public name As String
    Public Caption As String
    Public Param As String
    Public Level As Integer

    Public bPopup As Boolean
    Public bCombo As Boolean
    Public bButton As Boolean
    Public bSepar As Boolean
    Public bCheck As Boolean
    Public bChecked As Boolean
    Public FaceID As Integer
    Public popRef As Microsoft.Office.Core.CommandBarControl
    Public btnRef As Microsoft.Office.Core.CommandBarButton
    Public cmbRef As Microsoft.Office.Core.CommandBarComboBox

    Public Menu As clsMenu
    Public ParentMenuItem As clsMenuItem
    Public nChildren As Integer
    Public ChildItems As Object
    Public ItemTextNo As Integer

    ''' <summary>
    ''' Only check items toggle. bChecked flips even when no button exists to show the new state.
    ''' </summary>
    Public Sub Check()

        On Error Resume Next

        If bCheck Then
            bChecked = Not bChecked
            If btnRef Is Nothing Then Exit Sub
            btnRef.FaceId = 1087
            If bChecked Then
                btnRef.FaceId = 1087
            Else
                btnRef.FaceId = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Errors are ignored so that a control the host has already removed does not stop the call.
    ''' Each reference is cleared afterwards so the item stops holding the control.
    ''' </summary>
    Public Sub Delete()

        Dim ErrNumber As Integer

        On Error Resume Next

        ' if this is a popup then just delete it
        If bPopup Then
            On Error Resume Next
            Call popRef.Delete()
            popRef = Nothing

            ' if this is a regular button then delete it as well
            ' if it were a combo then delete that.
        ElseIf bButton Then
            If btnRef Is Nothing Then
                ErrNumber = 1
            Else
                On Error Resume Next
                Call btnRef.Delete()
                If Err.Number <> 0 Then
                    ErrNumber = 1
                End If
                btnRef = Nothing
            End If

        ElseIf bCombo Then
            ' A combo with no cmbRef set raises here, but the error is swallowed by the handler
            ' above.
            Call cmbRef.Delete()
            cmbRef = Nothing

        Else
            ErrNumber = 1
        End If

        ' getting here is not an error = just control got deleted

        On Error GoTo 0
    End Sub

End Class
