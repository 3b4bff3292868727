' Windows Forms helpers for the add-in's dialogs: finding open forms by Name, centering them over
' Excel's window or monitor, saving positions through the registry-setting helpers, and showing
' forms and message boxes. xlaShowForm reuses an open form or creates one, calls its late-bound
' Initialize, centers it with PositionForm and shows it owned by xlWindow. adFormInitialize and
' adFormDispose bracket a form's life: they toggle gModalFormDone and xlAddinStatus and restore
' Excel's screen refresh, focus and culture. jwMsgBox and SelectList pass data to their dialogs
' through module or global variables, so those are set before the form is created and read after
' it closes. Lookups scan Application.OpenForms by Name and act on the first match only.
#Region " Option "
Option Explicit On
#End Region


Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Module modForms

#Region "Windows API Definitions"

    ''' <summary>
    ''' Takes IntPtr handles, so Integer window handles from Excel are wrapped in New IntPtr or
    ''' converted at the call site.
    ''' </summary>
    Public Declare Function SetParent Lib "User32.dll" (ByVal ChildHwnd As IntPtr, ByVal ParentHwnd As IntPtr) As Integer
    Public Declare Function GetWindowRect Lib "User32.dll" (ByVal hwnd As IntPtr, ByRef lpRect As RECT) As Integer

    Public bFrmOptionsOpen As Boolean = False

    ''' <summary>
    ''' The field order Left, Top, Right, Bottom must stay as is, because GetWindowRect fills this
    ''' structure by reference in that order.
    ''' </summary>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

#End Region

#Region " Public Declarations "
    ''' <summary>
    ''' Set by jwMsgBox just before it creates frmMsgBox, so the dialog has its title and prompt
    ''' while it is shown.
    ''' </summary>
    Public sMsgBoxTitle As String
    Public sMsgBoxPrompt As String
#End Region

#Region " Constants "

    Public Const jw_CENTER As Integer = 0
    Public Const jw_CASCADE As Integer = 1

#End Region

    ''' <summary>
    ''' A negative value, the default, pumps the pending window messages once. Zero or more only
    ''' blocks the current thread for that many milliseconds and processes no messages.
    ''' </summary>
    Public Sub adDoEvents(Optional sleep As Integer = -1)
        If sleep >= 0 Then
            System.Threading.Thread.Sleep(sleep)
        Else
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub
    

#Region " Form Stuff "

    ''' <summary>
    ''' SetParent makes the form's window a child of Excel's main window. Reading oFrm.Handle
    ''' creates the window handle if the form has none yet.
    ''' </summary>
    Public Sub AlwaysOnTopSetParent(ByVal oFrm As Form, Optional ByVal bOnTop As Boolean = True)
        SetParent(oFrm.Handle, AddinModule.ExcelApp.Hwnd)
    End Sub

    Public Sub AlwaysOnTop(ByVal oFrm As Form, Optional ByVal bOnTop As Boolean = True)
    End Sub
   
    ''' <summary>
    ''' Searches depth-first in Controls order and returns the first control whose Name matches
    ''' exactly, or Nothing if none matches. A nested container is searched completely before its
    ''' later siblings.
    ''' </summary>
    Public Function GetFormControl(ByVal Page As Control, ByVal ctlName As String) As Control
        For Each ctl As Control In Page.Controls
            If ctl.Name = ctlName Then
                GetFormControl = ctl
                GoTo exit_sub
            End If
            If ctl.Controls.Count > 0 Then
                ' Recurse
                GetFormControl = GetFormControl(ctl, ctlName)
                If Not GetFormControl Is Nothing Then
                    GoTo exit_sub
                End If
            End If
        Next
exit_sub:
    End Function

#Region "Save and Restore Form Positions"

    Public Sub SaveFormPosition(ByVal frmAny As Form, Optional ByVal bSaveSize As Boolean = False)
        ' A negative Top or Left skips the whole save, including the size, so the stored values
        ' stay as they were.
        If frmAny.Top < 0 Or frmAny.Left < 0 Then
            Exit Sub
        End If
        ' Compares the enum's name, so a minimized or maximized form keeps its last stored normal
        ' position.
        If frmAny.WindowState.ToString = "Normal" Then
            SaveRegistrySetting("WindowPositions", frmAny.Name & "_Top", frmAny.Top.ToString, &H80000001)
            SaveRegistrySetting("WindowPositions", frmAny.Name & "_Left", frmAny.Left.ToString, &H80000001)
        End If
        ' A maximized form stores only its state and not its size, so the last normal size on
        ' record is kept for restoring.
        If bSaveSize Then
            If frmAny.WindowState.ToString = "Normal" Then
                SaveRegistrySetting("WindowPositions", frmAny.Name & "_Height", frmAny.Height.ToString, &H80000001)
                SaveRegistrySetting("WindowPositions", frmAny.Name & "_Width", frmAny.Width.ToString, &H80000001)
                SaveRegistrySetting("WindowPositions", frmAny.Name & "_WindowState", CInt(FormWindowState.Normal), &H80000001)
            End If
            If frmAny.WindowState.ToString = "Maximized" Then
                SaveRegistrySetting("WindowPositions", frmAny.Name & "_WindowState", CInt(FormWindowState.Maximized), &H80000001)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the size before the position, because the default Top and Left come from
    ''' GetFormCenter, which uses the form's current Height and Width. A form with no stored
    ''' position is centered on Excel's monitor. For example, on a 1920x1080 monitor at the origin,
    ''' a 400x300 form gets Left 760 and Top 390.
    ''' </summary>
    Public Sub RestoreFormPosition(ByVal frmAny As Form, Optional ByVal bRestoreSize As Boolean = False)
        If bRestoreSize Then
            frmAny.Height = CInt(GetRegistrySetting("WindowPositions", frmAny.Name & "_Height", frmAny.Height.ToString, &H80000001, ""))
            frmAny.Width = CInt(GetRegistrySetting("WindowPositions", frmAny.Name & "_Width", frmAny.Width.ToString, &H80000001, ""))
        End If
        frmAny.Top = CInt(GetRegistrySetting("WindowPositions", frmAny.Name & "_Top", GetFormCenter(frmAny, "Top"), &H80000001, ""))
        frmAny.Left = CInt(GetRegistrySetting("WindowPositions", frmAny.Name & "_Left", GetFormCenter(frmAny, "Left"), &H80000001, ""))
    End Sub

#End Region

#Region "Whitelabel Form Resources"
    ''' <summary>
    ''' Runs localization and the white-label icon for every form, then applies extra white-label
    ''' setup only to the six forms named below, matched by exact Name.
    ''' </summary>
    Public Sub LoadFormResources(ByVal oFrm As Form)
        DebugPrint("LoadFormResources: " & oFrm.Name)
        oLanguage.LocalizeForm5(oFrm)
        SetWhiteLabelIcon(oFrm)
        If oFrm.Name = "frmAbout" Then
            SetWhiteLabelAboutForm(oFrm)
        ElseIf oFrm.Name = "frmRegister" Then
            SetWhiteLabelRegisterForm(oFrm)
        ElseIf oFrm.Name = "frmMsgBox" Then
            SetWhiteLabelMsgBoxForm(oFrm)
        ElseIf oFrm.Name = "frmShortcuts" Then
            SetWhiteLabelShortcutsForm(oFrm)
        ElseIf oFrm.Name = "frmDoubleClickSortsConfirm" Then
            SetWhiteLabelfrmDoubleClickSortsConfirmForm(oFrm)
        ElseIf oFrm.Name = "frmConfirmCantUndo" Then
            SetWhiteLabelfrmConfirmCantUndo(oFrm)
        End If
        DebugPrint("LoadFormResources: Exit")
    End Sub
#End Region

    Public Sub jwMsgBox(ByVal sPrompt As String, Optional bCenter As Boolean = True)
        sMsgBoxTitle = GetWhiteLabelAppName()
        ' Turns CRLF, LF and the literal two-character sequence \n all into CRLF. For example, "a"
        ' & vbLf & "b\nc" becomes three lines. CRLF is first folded to LF so that it is not
        ' doubled.
        sMsgBoxPrompt = Replace(Replace(sPrompt, vbCrLf, vbLf), vbLf, "\n")
        sMsgBoxPrompt = Replace(sMsgBoxPrompt, "\n", vbCrLf)
        VB.Beep()
        Dim frmMsgBox As frmMsgBox = New frmMsgBox()
        If bCenter Then
            frmMsgBox.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Else
            frmMsgBox.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        End If
        ' Modal; the dialog is disposed as soon as it closes.
        frmMsgBox.ShowDialog()
        frmMsgBox.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the bounds of the whole monitor that holds Excel's main window, not Excel's window
    ''' itself. Any sParam other than "Left" or "Top" gives 0.
    ''' </summary>
    Public Function GetFormCenter(ByRef frm As Form, ByVal sParam As String) As Integer
        ' Returns either the form left or form top to provide center positioning
        ' sParam is either "Left" or "Top"

        ' Location of parent window 
        Dim xlParent As Integer = AddinModule.ExcelApp.Hwnd
        Dim xRect As System.Drawing.Rectangle
        Dim xSize As System.Drawing.Size
        Dim xLoc As System.Drawing.Point
        Dim nRectWidth As Integer
        Dim nRectHeight As Integer
        Dim nRectLeft As Integer
        Dim nRectTop As Integer
        Dim xCenter As Integer
        Dim yCenter As Integer
        xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(xlParent)).Bounds
        xSize = xRect.Size
        nRectWidth = xSize.Width
        xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(xlParent)).Bounds
        xSize = xRect.Size
        nRectHeight = xSize.Height
        xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(xlParent)).Bounds
        xLoc = xRect.Location
        nRectLeft = xLoc.X
        xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(xlParent)).Bounds
        xLoc = xRect.Location
        nRectTop = xLoc.Y

        ' Center form on excel window
        yCenter = CInt((nRectHeight - frm.Height) / 2)
        xCenter = CInt((nRectWidth - frm.Width) / 2)
        Select Case sParam
            Case "Left"
                GetFormCenter = xCenter + nRectLeft
            Case "Top"
                GetFormCenter = yCenter + nRectTop
            Case Else
                GetFormCenter = 0
        End Select
    End Function

    Public Sub PositionForm(ByRef frm As Form, ByVal Style As Integer)
        Dim hw As Integer
        ' xlWindow.Handle is preferred. If reading it throws, Excel's main window handle is used
        ' instead.
        Try
            hw = xlWindow.Handle
        Catch ex As Exception
            hw = AddinModule.ExcelApp.Hwnd
        End Try

        Try
            DebugPrint("PositionForm " & frm.Name & " xlWindow.Handle = " & hw)

            ' Location of parent window 
            Dim xRect As System.Drawing.Rectangle
            Dim xSize As System.Drawing.Size
            Dim xLoc As System.Drawing.Point
            Dim nRectWidth As Integer
            Dim nRectHeight As Integer
            Dim nRectLeft As Integer
            Dim nRectTop As Integer

            ' The monitor bounds only serve as the fallback when GetWindowRect fails.
            xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(hw)).Bounds
            xSize = xRect.Size
            nRectWidth = xSize.Width
            xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(hw)).Bounds
            xSize = xRect.Size
            nRectHeight = xSize.Height
            xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(hw)).Bounds
            xLoc = xRect.Location
            nRectLeft = xLoc.X
            xRect = System.Windows.Forms.Screen.FromHandle(New IntPtr(hw)).Bounds
            xLoc = xRect.Location
            nRectTop = xLoc.Y

            ' Set defaults if GetWindowRect fails
            Dim xlR As New RECT
            xlR.Top = nRectTop
            xlR.Left = nRectLeft
            xlR.Bottom = xlR.Top + nRectHeight
            xlR.Right = xlR.Left + nRectWidth

            ' A nonzero return means the call succeeded, and the window's screen rectangle
            ' replaces the monitor values. For example, a rectangle of (100,50)-(1300,850) gives a
            ' width of 1201 and a height of 801. A 400x300 form then gets offsets of 400 (from
            ' 400.5) and 250 (from 250.5), so its Location is (500,300).
            If GetWindowRect(hw, xlR) > 0 Then
                nRectWidth = xlR.Right - xlR.Left + 1
                nRectHeight = xlR.Bottom - xlR.Top + 1
                nRectLeft = xlR.Left
                nRectTop = xlR.Top
            Else
                DebugPrint("Can't get window rect for hw = " & hw)
            End If
            DebugPrint("Position form " & frm.Name & " x = " & nRectLeft & " y = " & nRectTop & " h = " & nRectHeight & " w = " & nRectWidth &
                        " frm.Height = " & frm.Height & " frm.Width = " & frm.Width)

            ' Position form on excel window
            Dim NewTop As Integer = CInt((nRectHeight - frm.Height) / 2)
            Dim NewLeft As Integer = CInt((nRectWidth - frm.Width) / 2)
            DebugPrint("NewTop = " & NewTop & " NewLeft = " & NewLeft)
            ' When the form is larger than the window, it is aligned to the window's top or left
            ' edge instead of extending beyond it.
            If NewTop < 0 Then
                NewTop = 0
            End If
            If NewLeft < 0 Then
                NewLeft = 0
            End If
            frm.Location = New System.Drawing.Point(NewLeft + nRectLeft, NewTop + nRectTop)
        Catch ex As Exception
            DebugPrint("Exception in PositionForm: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Centers on the monitor that holds xlWindow. Unlike PositionForm, it has no fallback handle
    ''' and does not clamp negative offsets.
    ''' </summary>
    Public Sub xxxPositionForm(ByRef frm As Form, ByVal Style As Integer)
        Dim hwnd As Integer
        Dim nRectWidth As Integer
        Dim nRectHeight As Integer
        Dim nRectLeft As Integer
        Dim nRectTop As Integer
        Dim xCenter As Integer
        Dim yCenter As Integer

        hwnd = xlWindow.Handle

        ' Location of parent window 
        nRectWidth = System.Windows.Forms.Screen.FromHandle(New IntPtr(hwnd)).Bounds.Size.Width
        nRectHeight = System.Windows.Forms.Screen.FromHandle(New IntPtr(hwnd)).Bounds.Size.Height
        nRectLeft = System.Windows.Forms.Screen.FromHandle(New IntPtr(hwnd)).Bounds.Location.X
        nRectTop = System.Windows.Forms.Screen.FromHandle(New IntPtr(hwnd)).Bounds.Location.Y

        ' Center form on excel window
        yCenter = CInt((nRectHeight - frm.Height) / 2)
        xCenter = CInt((nRectWidth - frm.Width) / 2)
        frm.Top = yCenter + nRectTop
        frm.Left = xCenter + nRectLeft
    End Sub

    ''' <summary>
    ''' True for any white-label form and for frmIcons and frmStatus; False for every other form
    ''' name.
    ''' </summary>
    Public Function IsASpecialForm(ByVal frm As Form) As Boolean
        IsASpecialForm = True           ' Assume success
        If Not IsWhiteLabelForm(frm.Name) Then
            ' Add any other forms that need toolbars etc.
            If frm.Name <> "frmIcons" And
                frm.Name <> "frmStatus" Then
                IsASpecialForm = False
            End If
        End If

    End Function

    Public Function adFormInitialize(ByVal frm As Form, Optional ByVal bUpdateMFD As Boolean = True) As Boolean
        adFormInitialize = False
        Try
            ' Switching to Manual makes Windows Forms honor a Location set by PositionForm instead
            ' of placing the form at the system default location.
            If frm.StartPosition = FormStartPosition.WindowsDefaultLocation Then
                frm.StartPosition = FormStartPosition.Manual
            End If
            DebugPrint(frm.Name & " Initialize")
            ' Pass False for forms that must not clear the shared gModalFormDone flag, which
            ' adFormDispose sets back to True.
            If bUpdateMFD Then
                gModalFormDone = False
            End If
            LoadFormResources(frm)
            ' Reached only when LoadFormResources did not throw. On an exception the message is
            ' logged and shown, and False is returned.
            adFormInitialize = True
        Catch ex As Exception
            Dim sMsg As String = frm.Name & " Initialize Exception: " & ex.Message
            DebugPrint(sMsg)
            MsgBoxDebugPrint(sMsg, vbCritical, Nothing)
        End Try
    End Function

    Public Sub adFormDispose(ByVal frm As Form, Optional ByVal bUpdateMFD As Boolean = True)
        Try
            DebugPrint(frm.Name & " Dispose")
            If bUpdateMFD Then
                ' Undoes the state set at initialize and show time: xlaShowForm sets xlAddinStatus
                ' to 1 when bStatus is True.
                gModalFormDone = True
                xlAddinStatus = 0
            End If
            xlScreenRefresh(True, False, False)
            StatusDone()
            xlSetFocus()
            ' Any leftover count in CalculationModeStack is discarded here. In the VB IDE a
            ' warning is also shown.
            If CalculationModeStack.nCalcs > 0 Then
                CalculationModeStack.nCalcs = 0
                If bVBIDE Then
                    MsgBox("Warning: CalculationModeStack is not empty")
                End If
            End If
        Catch ex As Exception
            DebugPrint(frm.Name & " Dispose Exception: " & ex.Message)
        End Try
        ' These run outside the Try block, so they happen even if the cleanup above threw.
        DebugPrintLevel = 0
        ResetExcelCulture()
    End Sub

    ''' <summary>
    ''' Only brings an already open frmShortcuts to the front, restoring it if minimized. If none is
    ''' open, nothing happens.
    ''' </summary>
    Public Sub ShowShortcuts()
        Dim frm As Form
        If System.Windows.Forms.Application.OpenForms.Count > 0 Then
            For Each frm In System.Windows.Forms.Application.OpenForms
                If frm.Name = "frmShortcuts" Then
                    If frm.WindowState = FormWindowState.Minimized Then
                        frm.WindowState = FormWindowState.Normal
                    End If
                    frm.Show()
                    frm.Select()
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first open form whose Name equals FormName exactly, or Nothing. Enumeration
    ''' errors are swallowed and also give Nothing.
    ''' </summary>
    Public Function xlaGetExistingForm(ByVal FormName As String) As Object
        xlaGetExistingForm = Nothing
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Form In System.Windows.Forms.Application.OpenForms
                    If frm.Name = FormName Then
                        xlaGetExistingForm = frm
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function xlaShowForm(ByVal FormName As String, Optional ByVal bModal As Boolean = False, Optional ByVal bCenter As Boolean = True, Optional ByVal bStatus As Boolean = True, Optional ByVal frmUse As Form = Nothing) As Object
        DebugPrint("xlaShowForm(" & FormName & ")")
        Dim frm As Object
        ' With On Error Resume Next, a failing statement is skipped, not raised. For example, if
        ' frm has no Initialize member, the If is treated as entered and the form is still shown.
        On Error Resume Next
        frm = Nothing
        ' The form comes from frmUse first, then from an open form with that Name, and only then
        ' from CreateNewForm.
        If frmUse Is Nothing Then
            frm = xlaGetExistingForm(FormName)
            If frm Is Nothing Then
                frm = CreateNewForm(FormName)
            End If
        Else
            frm = frmUse
        End If
        If frm Is Nothing Then
            DebugPrint("xlaShowForm(" & FormName & ") frm is NULL")
            Exit Function
        End If
        ' The form's Initialize result decides whether it is positioned and shown, or closed and
        ' Nothing returned to the caller.
        If frm.Initialize Then
            If bCenter Then
                PositionForm(frm, jw_CENTER)
            End If
            DebugPrint("xlaShowForm(" & FormName & ") frm Initialize success")
            If bStatus Then
                xlAddinStatus = 1
            End If
            If frm.WindowState = FormWindowState.Minimized Then
                frm.WindowState = FormWindowState.Normal
            End If
            ' Shown modeless with xlWindow as owner. adDoEvents then pumps messages so the form
            ' can paint before control returns.
            frm.Show(xlWindow)
            frm.Select()
            adDoEvents()
        Else
            DebugPrint("xlaShowForm(" & FormName & ") frm Initialize failed")
            frm.Close()
            frm = Nothing
        End If
        xlaShowForm = frm
    End Function

    ''' <summary>
    ''' Always creates a new instance, even if one is already open. It positions the form before
    ''' Initialize, and sets the Continue properties only after Initialize succeeds. The form is
    ''' shown without an owner.
    ''' </summary>
    Public Function xlaShowFormWithContinue(ByVal FormName As String, ByVal Param As String, ByVal Caption As String, ByVal bToggle As Boolean) As Object
        On Error Resume Next
        Dim frm As Object
        frm = CreateNewForm(FormName)
        If Not frm Is Nothing Then
            PositionForm(frm, jw_CENTER)
            If frm.Initialize Then
                xlAddinStatus = 1
                frm.ContinueParam = Param
                frm.ContinueCaption = Caption
                frm.ContinuebToggle = bToggle
                If frm.WindowState = FormWindowState.Minimized Then
                    frm.WindowState = FormWindowState.Normal
                End If
                frm.Show()
                frm.Select()
            Else
                frm.Close()
                frm = Nothing
            End If
        End If
        xlaShowFormWithContinue = frm
    End Function

    ''' <summary>
    ''' The two Try blocks are separate, so a failure refreshing the workbook navigator does not
    ''' stop the history grid from refreshing. ClosingBook is passed on to LoadSheets.
    ''' </summary>
    Public Sub UpdateWorkbookNavigators(Optional ByVal ClosingBook As String = "")
        Try
            Dim frmNav As Form = WorkbookNavigatorForm()
            If frmNav IsNot Nothing Then
                CType(frmNav, frmWKBNavigator).LoadSheets(ClosingBook)
            End If
        Catch ex As Exception
        End Try
        Try
            Dim frmHist As Form = HistoryNavigatorForm()
            If frmHist IsNot Nothing Then
                CType(frmHist, frmWKBHistory).InitGrid()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each of these finder functions returns the first open form with its fixed Name, or Nothing;
    ''' any enumeration error also gives Nothing.
    ''' </summary>
    Public Function WorkbookNavigatorForm() As Form
        WorkbookNavigatorForm = Nothing
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Form In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmWKBNavigator" Then
                        WorkbookNavigatorForm = frm
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function WorksheetNavigatorForm() As Form
        WorksheetNavigatorForm = Nothing
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Form In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmWKSNavigator" Then
                        WorksheetNavigatorForm = frm
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function SelectionNavigatorForm() As Form
        SelectionNavigatorForm = Nothing
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Form In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmSelectionNavigator" Then
                        SelectionNavigatorForm = frm
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function HistoryNavigatorForm() As Form
        HistoryNavigatorForm = Nothing
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Form In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmWKBHistory" Then
                        HistoryNavigatorForm = frm
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    Public Function ExtensionsDialogForm() As Form
        ExtensionsDialogForm = Nothing
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Form In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmExtensions" Then
                        ExtensionsDialogForm = frm
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Calls the late-bound RefreshTree on frmExtensions if it is open. Errors, such as a missing
    ''' member, are skipped silently.
    ''' </summary>
    Public Sub UpdateExtensionsDialog(ByVal oWb As Microsoft.Office.Interop.Excel.Workbook)
        On Error Resume Next
        Dim frm As Object = ExtensionsDialogForm()
        If frm IsNot Nothing Then
            frm.RefreshTree(oWb)
        End If
    End Sub

    ''' <summary>
    ''' Only the first open frmCellValues is reloaded, through its late-bound LoadGrid(True). Errors
    ''' are swallowed.
    ''' </summary>
    Public Sub xlUpdateColumnPropertiesForm()
        Dim frm As Object
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmCellValues" Then
                        frm.LoadGrid(True)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub xlUpdateRowViewForm()
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm As Object In System.Windows.Forms.Application.OpenForms
                    If frm.Name = "frmRowView" Then
                        frm.UpdateRowView()
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub xlUpdateFillCellsForm(ByVal range As Microsoft.Office.Interop.Excel.Range)
        Dim frm As Object
        Try
            If System.Windows.Forms.Application.OpenForms.Count > 0 Then
                For Each frm In System.Windows.Forms.Application.OpenForms
                    ' Whichever of the two forms comes first in OpenForms receives the range. If
                    ' both are open, the other one is not updated.
                    If frm.Name = "frmFillCells" Or frm.Name = "frmConvertCells" Then
                        frm.UpdateSelectedRange(range)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes into frmSELNav only while bSelectionNavigatorOpen is True. For B3:D7 the boxes show
    ''' Top 3, Left 2, Rows 5, Cols 3.
    ''' </summary>
    Public Sub xlUpdateSelectionNavigatorRange(ByVal Range As Microsoft.Office.Interop.Excel.Range)
        If bSelectionNavigatorOpen Then
            frmSELNav.txtTop.Text = CStr(Range.Row)
            frmSELNav.txtLeft.Text = CStr(Range.Column)
            frmSELNav.txtRows.Text = CStr(Range.Rows.Count)
            frmSELNav.txtCols.Text = CStr(Range.Columns.Count)
        End If
    End Sub

    ''' <summary>
    ''' The caption and list go to frmSelectList through globals set before it is created. The
    ''' chosen item is read back from gSelectedListItem only when the dialog returns OK. Otherwise,
    ''' or on any error, the result is an empty string.
    ''' </summary>
    Public Function SelectList(ByVal Caption As String, ByVal listArray As Object) As String
        Dim frm As frmSelectList
        SelectList = ""
        On Error Resume Next
        gSelectListCaption = Caption
        gSelectListArray = listArray
        frm = New frmSelectList()
        If frm.ShowDialog() = DialogResult.OK Then
            SelectList = gSelectedListItem
        End If
        frm.Dispose()
    End Function

#End Region

End Module
