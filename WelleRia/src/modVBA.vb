' Turns the state of Windows Forms dialogs into script text and delivers it either into the Excel
' macro recorder's VBA module or into a VB.NET source file that ScriptRun can later compile and
' run. Every emitter appends to the shared line buffer gEmittedScriptA. Callers must run
' ScriptEmitInit first, which creates that buffer and finds the recorder module, then make any
' number of emit calls, then call ScriptEmitFinit. The chosen target changes the syntax that is
' emitted. VBA output uses Set, calls without parentheses and Exit Sub. Settings output
' (bSettings) is wrapped in an adScript class stub and uses VB.NET syntax.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Vbe.Interop
Imports System.ComponentModel


Module modVBA

    ''' <summary>
    ''' When True, ScriptEmitFormSettings returns at once. Its ScriptEmitInit call would otherwise
    ''' replace the buffer holding the lines being recorded.
    ''' </summary>
    Public gMacroRecord As Boolean
    Public gMacroRecordFile As String
    Public gMacroRecordName As String
    Public gMacroPlayback As Int32
    Public gMacroPlaybackName As String
    Public gMacroRunning As Boolean = False
    ''' <summary>
    ''' These error fields are only read here, by ScriptDisplayError, which shows all five in one
    ''' message.
    ''' </summary>
    Public gScriptError As Int32
    Public gScriptErrorDesc As String
    Public gScriptErrorText As String
    Public gScriptErrorLine As Int32
    Public gScriptErrorColumn As Int32

    Private Const EmitterChunk As Int32 = 1024
    Private Const MaxEmitterSize As Int32 = 10000

    ''' <summary>
    ''' Each element is one finished output line. ScriptEmitInit recreates the list, ScriptEmitLine
    ''' appends to it, and ScriptGotoBookMark trims it.
    ''' </summary>
    Public gEmittedScriptA As ArrayList
    Public gEmittedScript() As String

    Public gEmitterIndex As Int32
    Public gEmitterSize As Int32
    ''' <summary>
    ''' Holds a line count of gEmittedScriptA rather than an index. ScriptEmitInit resets it to 0.
    ''' </summary>
    Public gEmitterBookMark As Int32

    ''' <summary>
    ''' Set by GetMacroRecorderCodeModule, and Nothing when no recorder module was found. Emitters
    ''' test it to choose between Exit Sub and EndScript.
    ''' </summary>
    Public MacroRecorderCodeModule As CodeModule
    Public MacroRecorderVBProject As VBProject

    Public gMacroFormParameters As String
    Public gUserForm As Object
    Public gScriptScreenRefresh As Boolean

    ''' <summary>
    ''' While True, ScriptEmitFinitVBA leaves the project's references alone, and the generated code
    ''' reaches the add-in only through Object variables.
    ''' </summary>
    Public gEmitLateBindingCode As Boolean = True
    ''' <summary>
    ''' Holds the partial line built by ScriptEmit. It is prefixed to the next ScriptEmitLine text
    ''' and then cleared.
    ''' </summary>
    Public gEmitterCurrentLine As String = ""


    ''' <summary>
    ''' Compiles ScriptText, then invokes the Shared function ScriptRun of class adScript with
    ''' adInstance as its only argument. The stub built by EmitVBNetStubHeader/Footer returns "True"
    ''' on success and the exception message otherwise, so any other result is shown as a warning.
    ''' If compilation fails, nothing runs and nothing is shown here.
    ''' </summary>
    Public Sub ScriptRun(ByVal MacroName As String, ByVal ScriptText As String)
        Try
            Dim handle As Object
            Dim retVal As String
            Dim adObject = New clsVBNETScript

            If adObject.Compile(ScriptText, False) Then
                handle = adObject.InvokeFunction("adScript", "ScriptRun", adInstance)
                retVal = handle.ToString
                If retVal <> "True" Then
                    MsgBoxDebugPrint(handle.ToString, vbExclamation + vbOKOnly, Nothing)
                End If
            End If

        Catch ex As Exception
            ' This catches exceptions raised while compiling or invoking, including a ToString
            ' call on a Nothing result.
            MsgBoxDebugPrint("ScriptRun: " + ex.Message, vbCritical + vbOKOnly, Nothing)
        End Try

    End Sub

    Public Sub ScriptDisplayError()

        Dim ErrString As String

        ErrString = _
            "Description: " & gScriptErrorDesc & vbCrLf & _
            "Script Text: " & gScriptErrorText & vbCrLf & _
            "Error Number: " & gScriptError & vbCrLf & _
            "Line Number: " & gScriptErrorLine & vbCrLf & _
            "Column Number: " & gScriptErrorColumn

        MsgBoxDebugPrint(ErrString, vbOKOnly + vbCritical, Nothing)
    End Sub

    'Call To Emit VBA Settings Script for a Form
    Public Sub ScriptEmitFormSettings(ByVal oForm As Object, ByVal settingsType As String, _
                                                              ByVal fil As String, _
                                                              Optional ByVal omitList As String = "", _
                                                              Optional ByVal bClose As Boolean = True)

        If gMacroRecord = True Then Exit Sub

        ' bSettings True makes the buffer start with the VB.NET stub header. ScriptEmitGetForm and
        ' the control emitters then produce VB.NET syntax.
        ScriptEmitInit("' ----- " & THISAPP & " Settings: " & settingsType, True)
        ScriptEmitGetForm(oForm.Name, True)

        ScriptEmitFormControls(oForm, omitList, True)

        ' With bClose False the caller can emit further lines first. It must then call
        ' ScriptEmitFinit(fil, True) itself, or the stub footer is never added and the file will
        ' not compile.
        If bClose Then ScriptEmitFinit(fil, True)
    End Sub

    ''' <summary>
    ''' Opens the adScript class and its Shared ScriptRun function, which is the name and signature
    ''' ScriptRun invokes. The parameter is named "o" plus the cleaned app name, so the emitted
    ''' "oName." calls bind to it. The function defaults to "False" and leaves a Try open for
    ''' EmitVBNetStubFooter to close.
    ''' </summary>
    Private Sub EmitVBNetStubHeader()

        ScriptEmitLine("Imports System")
        ScriptEmitLine("Imports Microsoft.VisualBasic")
        ScriptEmitLine("")
        ScriptEmitLine("Class adScript")
        ScriptEmitLine("")
        ScriptEmitLine("Public Shared Function ScriptRun(ByVal o" & ScriptCleanObjectName(THISAPP) & " As Object) As Object")
        ScriptEmitLine("")
        ScriptEmitLine("ScriptRun = ""False""")
        ScriptEmitLine("")
        ScriptEmitLine("Try")
        ScriptEmitLine("")
    End Sub

    ''' <summary>
    ''' Sets the result to "True" only after every body line has run, and returns the exception
    ''' message from Catch. It closes the Try, Function and Class opened by the header, so it must
    ''' be emitted exactly once, as the last text.
    ''' </summary>
    Private Sub EmitVBNetStubFooter()

        ScriptEmitLine("")
        ScriptEmitLine("ScriptRun = ""True""")
        ScriptEmitLine("")
        ScriptEmitLine("Catch ex As Exception")
        ScriptEmitLine("")
        ScriptEmitLine("ScriptRun = ex.Message")
        ScriptEmitLine("")
        ScriptEmitLine("End Try")
        ScriptEmitLine("")
        ScriptEmitLine("End Function")
        ScriptEmitLine("")
        ScriptEmitLine("End Class")
    End Sub


    'Initializes the Script Emitter
    Public Sub ScriptEmitInit(Optional ByVal Comment As String = "", Optional ByVal bSettings As Boolean = False)

        ' The module is looked up again on every init, so MacroRecorderCodeModule reflects whether
        ' recording is active now, not at some earlier call.
        GetMacroRecorderCodeModule()
        gEmitterBookMark = 0
        gEmittedScriptA = New ArrayList

        ' The leading line feed separates this block from earlier recorded code. The comment
        ' records the user name and the current time.
        If Comment <> "" Then ScriptEmitLine("" & vbLf & "'" & Comment & " User: " & UserName() & " Date:" & Now())

        If bSettings Then
            EmitVBNetStubHeader()
        Else
            ' In VBA output, a recorded call that fails does not stop the rest of the macro.
            ScriptEmitLine("On Error Resume Next" & vbLf)
        End If

    End Sub

    'Emits a line of text.  If the current ScriptEmit is pending then it is concatenated to the current 
    'emitted line and appended to the emitted lines array
    Public Sub ScriptEmitLine(ByVal lin As String)
        ' A pending ScriptEmit fragment is joined with lin into a single element. For example,
        ' ScriptEmit("A = Array("), ScriptEmit("1"), ScriptEmitLine(")") yields one line, "A =
        ' Array(1)". A fragment that no ScriptEmitLine follows never reaches the buffer.
        If gEmitterCurrentLine <> "" Then
            gEmittedScriptA.Add(gEmitterCurrentLine + lin)
            gEmitterCurrentLine = ""
        Else
            gEmittedScriptA.Add(lin)
        End If
    End Sub


    'Emit text without line feed
    Public Sub ScriptEmit(ByVal lin As String)
        gEmitterCurrentLine = gEmitterCurrentLine + lin
    End Sub

    'Finialize the emitterscript by writing it to a file or adding it to the VBA project code module
    Public Sub ScriptEmitFinit(Optional ByVal fil As String = "", Optional ByVal bSettings As Boolean = False)
        Dim wtrText As StreamWriter
        Dim i As Int32

        Try

            If fil = "" Then
                If (MacroRecorderCodeModule IsNot Nothing) Then
                    ' The globals and accessor function must exist in the project before the
                    ' replayed lines call oName.
                    ScriptEmitFinitVBA()
                    For i = 1 To gEmittedScriptA.Count
                        ' Each buffered line is passed to Excel's RecordMacro, which writes it
                        ' into the active recording.
                        AddinModule.ExcelApp.RecordMacro(gEmittedScriptA(i - 1) & vbLf)
                    Next i
                    Exit Sub
                End If
            Else
                If bSettings Then
                    ' The footer is added only for file output. The matching header came from
                    ' ScriptEmitInit(…, True).
                    EmitVBNetStubFooter()
                End If
                If gEmittedScriptA.Count > 0 Then
                    ' The StreamWriter overwrites any existing file. When the buffer is empty, no
                    ' file is created or changed.
                    wtrText = New StreamWriter(fil)
                    For i = 1 To gEmittedScriptA.Count
                        wtrText.WriteLine(gEmittedScriptA(i - 1))
                    Next i
                    wtrText.Close()
                End If
            End If
        Catch ex As Exception
            MsgBoxDebugPrint(ex.Message, vbCritical + vbOKOnly, Nothing)
        End Try

    End Sub

    'Set a bookmark in the emitted script
    Public Sub ScriptBookMark()
        ' Records the current line count, so ScriptGotoBookMark can discard everything emitted
        ' after this point.
        gEmitterBookMark = gEmittedScriptA.Count
    End Sub

    'Goto a bookmark in the emitted script
    Public Sub ScriptGotoBookMark()
        ' Removes lines from the end until the count equals the bookmark. If the list is already
        ' shorter, nothing is removed. A pending ScriptEmit fragment is left untouched.
        While gEmittedScriptA.Count > gEmitterBookMark
            gEmittedScriptA.RemoveAt(gEmittedScriptA.Count - 1)
        End While
    End Sub

    'Emit the FormLoad Statement
    Public Sub ScriptEmitFormLoad(ByVal frmName As String, Optional ByVal csvParms As String = "")

        ScriptEmitLine("'Open " & frmName & " form")
        If csvParms <> "" Then
            ' csvParms goes in as a second quoted string argument without quote escaping. The
            ' result is stored in the "NameForm" variable that the control setters use.
            ScriptEmitLine("Set " & ScriptCleanObjectName(THISAPP) & "Form = o" & ScriptCleanObjectName(THISAPP) & ".FormLoad(""" & frmName & """, """ & csvParms & """)" & vbLf)
        Else
            ScriptEmitLine("Set " & ScriptCleanObjectName(THISAPP) & "Form = o" & ScriptCleanObjectName(THISAPP) & ".FormLoad(""" & frmName & """)" & vbLf)
        End If

    End Sub

    ''' <summary>
    ''' The settings branch emits VB.NET: a typed Dim, MsgBox with parentheses, and Exit Function,
    ''' because it runs inside the stub function. The VBA branch uses Set, and ends with Exit Sub
    ''' when a recorder module exists or EndScript otherwise.
    ''' </summary>
    Public Sub ScriptEmitGetForm(ByVal frmName As String, Optional ByVal bSettings As Boolean = False)
        If bSettings Then
            ScriptEmitLine("Dim " & ScriptCleanObjectName(THISAPP) & "Form As Object = o" & ScriptCleanObjectName(THISAPP) & ".GetForm(""" & frmName & """)")
            ScriptEmitLine("If " & ScriptCleanObjectName(THISAPP) & "Form Is Nothing Then")
            ScriptEmitLine(vbTabs(1) & "MsgBox (""Unable to load form settings.""" & ")")
            ScriptEmitLine(vbTabs(1) & "Exit Function")
            ScriptEmitLine("End If")
        Else
            ScriptEmitLine("Set " & ScriptCleanObjectName(THISAPP) & "Form = o" & ScriptCleanObjectName(THISAPP) & ".GetForm(""" & frmName & """)")
            ScriptEmitLine("If " & ScriptCleanObjectName(THISAPP) & "Form Is Nothing Then")
            ScriptEmitLine(vbTabs(1) & "MsgBox ""Unable to load form settings.""")
            If (MacroRecorderCodeModule Is Nothing) Then
                ScriptEmitLine(vbTabs(1) & "EndScript")
            Else
                ScriptEmitLine(vbTabs(1) & "Exit Sub")
            End If
            ScriptEmitLine("End If")
        End If
    End Sub

    ''' <summary>
    ''' Joins the 1-based name lists f1(1..n1) and f2(1..n2) into aColTemp, starting at index 1.
    ''' After the loops, iCnt is one more than the total. The arrays allow indexes up to
    ''' xlaMaxCols(), so n1+n2 must not exceed it.
    ''' </summary>
    Public Sub ScriptEmitRequiredFields(ByVal n1 As Int32, ByVal f1 As Object, ByVal n2 As Int32, ByVal f2 As Object, ByVal wksSchema As clsWorksheetSchema)

        Dim i, iCnt As Int32
        Dim aColTemp(xlaMaxCols()) As String
        Dim aColTypeTemp(xlaMaxCols()) As String

        iCnt = 1
        For i = 1 To n1
            aColTemp(iCnt) = f1(i)
            iCnt = iCnt + 1
        Next i
        For i = 1 To n2
            aColTemp(iCnt) = f2(i)
            iCnt = iCnt + 1
        Next i

        For i = 1 To iCnt - 1
            aColTypeTemp(i) = "T"
            ' Schema type 2 becomes "N", 3 becomes "D", and any other value becomes "T".
            Select Case wksSchema.iColTypes(wksSchema.ColumnNumber(aColTemp(i), True))
                Case 2
                    aColTypeTemp(i) = "N"
                Case 3
                    aColTypeTemp(i) = "D"
                Case Else
                    aColTypeTemp(i) = "T"
            End Select
        Next i

        ScriptEmitLine("' Make sure the required columns exist in current worksheet")

        'Here we need to construct array of strings that reflects the standard raw data set
        ScriptEmit(ScriptCleanObjectName(THISAPP) & "RequiredColumns = Array(")

        ' Emits name/type pairs into one VBA Array. Numeric "Qty" and text "Name" give
        ' Array("Qty", "N", "Name", "T"), with the ", " separator left out after the last pair.
        For i = 1 To iCnt - 1
            ScriptEmit("""" & EscapeVBQuotes(aColTemp(i)) & """" & ", ")
            ScriptEmit("""" & aColTypeTemp(i) & """")
            If i < iCnt - 1 Then ScriptEmit(", ")
        Next i

        ScriptEmitLine(")")
        ScriptEmitLine(vbTabs(0) & "If Not o" & ScriptCleanObjectName(THISAPP) + ".CheckRequiredColumns(" & ScriptCleanObjectName(THISAPP) + "RequiredColumns) Then")
        ScriptEmitLine(vbTabs(1) & "MsgBox ""One or more required columns is missing or is of the wrong type""")
        If (MacroRecorderCodeModule Is Nothing) Then
            ScriptEmitLine(vbTabs(1) & "EndScript")
        Else
            ScriptEmitLine(vbTabs(1) & "Exit Sub")
        End If

        ScriptEmitLine(vbTabs(0) & "End If" & vbLf)

    End Sub

    ''' <summary>
    ''' Differs from ScriptEmitRequiredFields in two ways. f2 holds column numbers at 0-based
    ''' positions, which are turned into names through the schema. bSettings switches to VB.NET
    ''' syntax. Without bSettings it always emits Exit Sub, whatever the recorder state.
    ''' </summary>
    Public Sub ScriptEmitRequiredFieldsEX(ByVal n1 As Int32, ByVal f1() As String, ByVal n2 As Int32, ByVal f2 As Object, ByVal wksSchema As clsWorksheetSchema, Optional ByVal bSettings As Boolean = False)

        Dim i, iCnt As Int32
        Dim errMsgB As String = ""
        Dim errMsgE As String = ""
        If bSettings Then
            errMsgB = "("
            errMsgE = ")"
        End If
        Dim aColTemp(xlaMaxCols()) As String
        Dim aColTypeTemp(xlaMaxCols()) As String

        iCnt = 1
        For i = 1 To n1
            aColTemp(iCnt) = f1(i)
            iCnt = iCnt + 1
        Next i
        For i = 1 To n2
            aColTemp(iCnt) = wksSchema.ColumnName(f2(i - 1), False)
            iCnt = iCnt + 1
        Next i

        For i = 1 To iCnt - 1
            aColTypeTemp(i) = "T"
            Select Case wksSchema.iColTypes(wksSchema.ColumnNumber(aColTemp(i), True))
                Case 2
                    aColTypeTemp(i) = "N"
                Case 3
                    aColTypeTemp(i) = "D"
                Case Else
                    aColTypeTemp(i) = "T"
            End Select
        Next i

        ScriptEmitLine("' Make sure the required columns exist in current worksheet")

        'Here we need to construct array of strings that reflects the standard raw data set
        ScriptEmit(ScriptCleanObjectName(THISAPP) & "RequiredColumns = Array(")

        For i = 1 To iCnt - 1
            ScriptEmit("""" & EscapeVBQuotes(aColTemp(i)) & """" & ", ")
            ScriptEmit("""" & aColTypeTemp(i) & """")
            If i < iCnt - 1 Then ScriptEmit(", ")
        Next i

        ScriptEmitLine(")")
        ScriptEmitLine(vbTabs(0) & "If Not o" & ScriptCleanObjectName(THISAPP) + ".CheckRequiredColumns(" & ScriptCleanObjectName(THISAPP) + "RequiredColumns) Then")
        ' errMsgB and errMsgE add parentheses around the MsgBox argument only for VB.NET output.
        ScriptEmitLine(vbTabs(1) + "MsgBox " + errMsgB + """One or more required columns is missing or is of the wrong type""" + errMsgE)
        If bSettings Then
            ScriptEmitLine(vbTabs(1) & "Exit Function")
        Else
            ScriptEmitLine(vbTabs(1) & "Exit Sub")
        End If

        ScriptEmitLine(vbTabs(0) & "End If" & vbLf)
    End Sub

    Public Sub ScriptEmitShowForm()
        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form.Show")
    End Sub

    ''' <summary>
    ''' Four button names map to dedicated methods, and every other name becomes a generic
    ''' ButtonClick call. Each call is surrounded by blank lines.
    ''' </summary>
    Public Sub ScriptEmitButtonClick(ByVal btnName As String)

        If btnName = "Done" Then
            ScriptEmitLine(vbLf & "o" & ScriptCleanObjectName(THISAPP) & ".FormExecute" & vbLf)
        ElseIf btnName = "Close" Then
            ScriptEmitLine(vbLf & "o" & ScriptCleanObjectName(THISAPP) & ".FormClose" & vbLf)
        ElseIf btnName = "Add" Then
            ScriptEmitLine(vbLf & "o" & ScriptCleanObjectName(THISAPP) & ".AddColumn" & vbLf)
        ElseIf btnName = "Fill" Then
            ScriptEmitLine(vbLf & "o" & ScriptCleanObjectName(THISAPP) & ".FillCells" & vbLf)
        Else
            ScriptEmitLine(vbLf & "o" & ScriptCleanObjectName(THISAPP) & ".ButtonClick """ & btnName & """" & vbLf)
        End If

    End Sub

    ''' <summary>
    ''' Removes hyphens and spaces so the app name can form identifiers such as oName and NameForm.
    ''' For example, "My-App 2" becomes "MyApp2". No other characters are removed.
    ''' </summary>
    Public Function ScriptCleanObjectName(ByVal txt As String) As String
        Dim s As String
        s = Replace(txt, "-", "")
        s = Replace(s, " ", "")
        ScriptCleanObjectName = s
    End Function

    'Runs the specified command on the WelleRia Addin
    Public Sub ScriptEmitVBARunCommand(ByVal Cmd As String)
        ' Any failure, including having no recorder, is ignored silently. Unlike the other
        ' emitters, this writes straight into the recording instead of to the buffer.
        On Error Resume Next

        GetMacroRecorderCodeModule()

        If MacroRecorderCodeModule IsNot Nothing Then
            ScriptEmitFinitVBA()
            AddinModule.ExcelApp.RecordMacro(vbLf & "'" & ScriptCleanObjectName(THISAPP) & ": " & Cmd)
            AddinModule.ExcelApp.RecordMacro("o" & ScriptCleanObjectName(THISAPP) & ".Run """ & Cmd & """")
        End If

    End Sub

    ''' <summary>
    ''' Makes sure the recording project holds the support code that recorded lines depend on. That
    ''' code is a set of globals plus an oName function, which fetches the add-in object through
    ''' Application.COMAddIns on first use and caches it.
    ''' </summary>
    Private Sub ScriptEmitFinitVBA()
        On Error Resume Next

        Dim n As Int32
        Dim rf As Object
        Dim s As String
        Dim dllSpec As String
        Dim errMsg As String

        ' bVBIDE selects the .tlb file next to the add-in DLL instead of the DLL itself.
        If bVBIDE Then
            dllSpec = Replace(PathAppend(AppPath, AppDll, "", ""), ".dll", ".tlb")
        Else
            dllSpec = PathAppend(AppPath, AppDll, "", "")
        End If

        ' Only when early binding is selected: removes the first reference whose path contains
        ' either name, then adds dllSpec. Add failures are shown unless the error number is 32813.
        If Not gEmitLateBindingCode Then
            For n = 1 To MacroRecorderVBProject.References.Count
                Err.Clear()
                rf = MacroRecorderVBProject.References.Item(n)
                If InStr(1, rf.FullPath, "WelleRia", CompareMethod.Text) > 0 Or InStr(1, rf.FullPath, "Easy-xl", CompareMethod.Text) > 0 Then
                    MacroRecorderVBProject.References.Remove(CType(rf, Reference))
                    errMsg = Err.Description
                    Exit For
                End If
            Next n
            MacroRecorderVBProject.References.AddFromFile(dllSpec)
            If Err.Number <> 0 Then
                If Err.Number <> 32813 Then
                    jwMsgBox(aaMsg(3380, "Warning: Unable to add reference to ", False) & dllSpec & vbLf & Err.Description, True)
                End If
            End If
        End If

        s = ""

        s = s & "'" & ScriptCleanObjectName(THISAPP) & " globals" & vbCrLf
        s = s & "Public g" & ScriptCleanObjectName(THISAPP) & " As Object" & vbCrLf
        s = s & "Public " & ScriptCleanObjectName(THISAPP) & "Form" & vbCrLf
        s = s & "Public " & ScriptCleanObjectName(THISAPP) & "RequiredColumns" & vbCrLf
        s = s & vbCrLf
        s = s & "'Returns the " & ScriptCleanObjectName(THISAPP) & " object." & vbCrLf
        s = s & "'Creates the object if it hasn't been created yet" & vbCrLf
        s = s & "Public Function o" & ScriptCleanObjectName(THISAPP) & "() As Object" & vbCrLf
        s = s & vbCrLf
        s = s & "If g" & ScriptCleanObjectName(THISAPP) & " Is Nothing Then" & vbCrLf
        s = s & "    Set g" & ScriptCleanObjectName(THISAPP) & " = " & _
                     "Application.COMAddIns(""WelleRia.AddinModule"").Object.GetAddinInstance()" & vbCrLf
        s = s & "End If" & vbCrLf
        s = s & vbCrLf
        s = s & "Set o" & ScriptCleanObjectName(THISAPP) & " = g" & ScriptCleanObjectName(THISAPP) & vbCrLf
        s = s & vbCrLf
        s = s & "End Function" & vbCrLf

        If Not IsCodeInAnyModule(s) Then
            MacroRecorderCodeModule.InsertLines(1, s)
        End If

    End Sub

    ''' <summary>
    ''' Reads each non-empty component as one string and stops at the first one that contains
    ''' vbCode.
    ''' </summary>
    Private Function IsCodeInAnyModule(ByVal vbCode As String) As Boolean
        Dim aComp As VBComponent
        Dim aModule As CodeModule
        Dim codeText As String
        IsCodeInAnyModule = False

        For Each aComp In MacroRecorderVBProject.VBComponents
            aModule = aComp.CodeModule
            If aModule.CountOfLines > 0 Then
                codeText = aModule.Lines(1, aModule.CountOfLines)
                If InStr(1, codeText, vbCode, CompareMethod.Text) > 0 Then
                    IsCodeInAnyModule = True
                    Exit For
                End If
            End If
        Next
    End Function


    ''' <summary>
    ''' Finds the module Excel's recorder writes to. It records a marker line, scans every project,
    ''' component and line for it, deletes it, and stores that module and project. Both fields are
    ''' cleared first, so any failure, such as no active recording or no VBE access, jumps to L0 and
    ''' leaves them Nothing.
    ''' </summary>
    Public Sub GetMacroRecorderCodeModule()
        Dim c As VBComponent
        Dim cm As CodeModule
        Dim p As VBProject
        Dim i As Int32
        Dim s As String

        MacroRecorderCodeModule = Nothing
        MacroRecorderVBProject = Nothing

        On Error GoTo L0

        s = "Dim EasyXLTestCode"
        AddinModule.ExcelApp.RecordMacro(s)
        For Each p In AddinModule.ExcelApp.VBE.VBProjects
            For Each c In p.VBComponents
                cm = c.CodeModule
                For i = 1 To cm.CountOfLines
                    If InStr(1, cm.Lines(i, 1), s, CompareMethod.Text) > 0 Then
                        cm.DeleteLines(i, 1)
                        MacroRecorderCodeModule = cm
                        MacroRecorderVBProject = p
                        Exit Sub
                    End If
                Next i
            Next c
        Next p
L0:

    End Sub

    ''' <summary>
    ''' Emits a reset and then one CheckListItem per checked entry, in CheckedItems order. For
    ''' example, "lstCols" with "A" checked gives ResetCheckList "lstCols" and then CheckListItem
    ''' "lstCols", "A". Parentheses are added for VB.NET output.
    ''' </summary>
    Public Sub EmitCheckListItems(ByVal frm As Form, ByVal x As CheckedListBox, Optional ByVal bSettings As Boolean = False)

        Dim errMsgB As String = ""
        Dim errMsgE As String = ""
        If bSettings Then
            errMsgB = "("
            errMsgE = ")"
        End If

        Dim i As Int32

        Try

            ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".ResetCheckList " + errMsgB + """" & x.Name & """" + errMsgE)

            For i = 1 To x.CheckedItems.Count
                ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".CheckListItem " + errMsgB + """" & x.Name & """, """ & EscapeVBQuotes(x.CheckedItems(i - 1).ToString) & """" + errMsgE)
            Next i

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Doubles each quote so the text can sit inside a VB string literal. For example, say "hi"
    ''' becomes say ""hi"".
    ''' </summary>
    Public Function EscapeVBQuotes(ByVal txt As String) As String
        EscapeVBQuotes = Replace(txt, """", """""")
    End Function

    ''' <summary>
    ''' Replays every item of the list, whether selected or not, after a ResetList call.
    ''' </summary>
    Public Sub EmitListItems(ByVal x As ListBox, Optional ByVal bSettings As Boolean = False)
        Dim i As Int32
        Dim errMsgB As String = ""
        Dim errMsgE As String = ""
        If bSettings Then
            errMsgB = "("
            errMsgE = ")"
        End If

        Try
            ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".ResetList " + errMsgB + """" & x.Name & """" + errMsgE)
            For i = 1 To x.Items.Count
                ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".AddListItem " + errMsgB + """" & x.Name & """, """ & EscapeVBQuotes(x.Items(i - 1).ToString) & """" + errMsgE)
            Next i
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' An empty combo, or one showing the localized "None" text, emits nothing. The six sort combos
    ''' become SortColumn calls for levels 1 to 6. Each level reads optPrimarySort at index 1, 3, 5,
    ''' 7, 9 or 11, and adds a False argument when that option is set. Any other combo has its Text
    ''' assigned.
    ''' </summary>
    Public Sub EmitComboBox(ByVal frm As Object, ByVal x As ComboBox, Optional ByVal bSettings As Boolean = False)
        On Error Resume Next

        Dim errMsgB As String = ""
        Dim errMsgE As String = ""
        If bSettings Then
            errMsgB = "("
            errMsgE = ")"
        End If

        If Not (x.Text = "" Or x.Text = aaMsg(1771, "None", False)) Then
            If x.Name = "cmbPSortCol" Then
                If frm.optPrimarySort(1) Then
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "1, """ & EscapeVBQuotes(x.Text) & """, False" + errMsgE)
                Else
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "1, """ & EscapeVBQuotes(x.Text) & """" + errMsgE)
                End If
            ElseIf x.Name = "cmbSSortCol" Then
                If frm.optPrimarySort(3) Then
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "2, """ & EscapeVBQuotes(x.Text) & """, False" + errMsgE)
                Else
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "2, """ & EscapeVBQuotes(x.Text) & """" + errMsgE)
                End If
            ElseIf x.Name = "cmbTSortCol" Then
                If frm.optPrimarySort(5) Then
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "3, """ & EscapeVBQuotes(x.Text) & """, False" + errMsgE)
                Else
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "3, """ & EscapeVBQuotes(x.Text) & """" + errMsgE)
                End If
            ElseIf x.Name = "cmb4SortCol" Then
                If frm.optPrimarySort(7) Then
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "4, """ & EscapeVBQuotes(x.Text) & """, False" + errMsgE)
                Else
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "4, """ & EscapeVBQuotes(x.Text) & """" + errMsgE)
                End If
            ElseIf x.Name = "cmb5SortCol" Then
                If frm.optPrimarySort(9) Then
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "5, """ & EscapeVBQuotes(x.Text) & """, False" + errMsgE)
                Else
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "5, """ & EscapeVBQuotes(x.Text) & """" + errMsgE)
                End If
            ElseIf x.Name = "cmb6SortCol" Then
                If frm.optPrimarySort(11) Then
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "6, """ & EscapeVBQuotes(x.Text) & """, False" + errMsgE)
                Else
                    ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SortColumn " + errMsgB + "6, """ & EscapeVBQuotes(x.Text) & """" + errMsgE)
                End If
            Else
                ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".Text = """ & Replace(x.Text, """", """""") & """")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the names of all direct children of frm that are not in the comma-separated
    ''' includeList. Element 0 of the parsed array holds the count. Controls nested in a GroupBox or
    ''' TabPage are never examined, so they never enter the returned list.
    ''' </summary>
    Public Function ScriptOmitListAllExcept(ByVal frm As Form, ByVal includeList As String) As String

        Dim bInclude As Boolean
        Dim i As Int32
        Dim includeListA() As String = ParseString(includeList, ",", 32)
        Dim nIncludeArraySize As Int32 = jwVal(includeListA(0))
        Dim omitList As String

        omitList = ""

        On Error Resume Next

        For Each ctl As Windows.Forms.Control In frm.Controls
            bInclude = True
            For i = 1 To nIncludeArraySize
                If ctl.Name = includeListA(i) Then
                    bInclude = False
                    Exit For
                End If
            Next i
            If bInclude Then
                omitList = omitList & ctl.Name & ","
            End If
        Next ctl

        ScriptOmitListAllExcept = Chop(omitList)

    End Function

    ''' <summary>
    ''' Skips controls whose name is in omitList. Otherwise it dispatches on the runtime class name,
    ''' so a subclass with its own name matches no Case and emits nothing.
    ''' </summary>
    Public Sub ScriptEmitControl(ByVal frm As Form, ByVal x As Windows.Forms.Control, Optional ByVal omitList As String = "", Optional ByVal bSettings As Boolean = False)
        Dim omitListA() As String = ParseString(omitList, ",", 256)
        Dim nOmitArraySize As Int32 = jwVal(omitListA(0))
        Dim omitStr As String
        Dim ctlType As String
        Dim i As Int32

        omitStr = x.Name

        Dim bOKToEmit = True

        For i = 1 To nOmitArraySize
            If x.Name = omitListA(i) Then
                bOKToEmit = False
                Exit For
            End If
        Next i

        If bOKToEmit Then
            ctlType = TypeName(x)
            Select Case ctlType

                Case "ComboBox"
                    EmitComboBox(frm, CType(x, ComboBox), bSettings)

                Case "CheckedListBox"
                    EmitCheckListItems(frm, CType(x, CheckedListBox), bSettings)

                Case "ListBox"
                    ' A Tag of "vbaPopulate" replays the whole list contents; any other ListBox
                    ' emits only its selected text.
                    If x.Tag = "vbaPopulate" Then
                        EmitListItems(CType(x, ListBox), bSettings)
                    Else
                        If bSettings Then
                            ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SelectListItem (""" & x.Name & """, """ & EscapeVBQuotes(x.Text) & """" & ")")
                        Else
                            ScriptEmitLine("o" & ScriptCleanObjectName(THISAPP) & ".SelectListItem """ & x.Name & """, """ & EscapeVBQuotes(x.Text) & """")
                        End If
                    End If

                Case "TextBox"
                    ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".Text = """ & Replace(x.Text, """", """""") & """")

                Case "CheckBox"
                    ' This box is emitted only when checked, so an unchecked state is never
                    ' written.
                    If x.Name = "chkAppendOutputToSheet" And Not (CType(x, CheckBox).Checked) Then
                        Return
                    End If
                    ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".Checked = " & CType(x, CheckBox).Checked)


                Case "RadioButton"

                    ' Its state is already carried by the False argument of the SortColumn calls
                    ' in EmitComboBox.
                    If x.Name = "optPrimarySort" Then
                        Return
                    End If

                    ' Only the checked button of a group is emitted. Checking it clears its
                    ' siblings on the form.
                    If CType(x, RadioButton).Checked Then
                        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".Checked = " & CType(x, RadioButton).Checked)
                    End If

                Case "DateTimePicker"
                    Dim dtp = CType(x, DateTimePicker)
                    ' A VB date literal needs month/day/year, so the format is fixed with the
                    ' invariant culture. Seconds are dropped.
                    ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".Value = #" & dtp.Value.ToString("M/d/yyyy HH:mm", System.Globalization.CultureInfo.InvariantCulture) & "#")

                Case "Label"
                    ' Only labels whose names start with "txt" carry values worth replaying.
                    If Left(x.Name, 3) = "txt" Then
                        ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".Text = """ & Replace(x.Text, """", """""") & """")
                    End If

                Case "TabControl"
                    ScriptEmitLine(ScriptCleanObjectName(THISAPP) & "Form." & x.Name & ".SelectedIndex = " & CObj(x).SelectedIndex)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Descends only into GroupBox, TabControl and TabPage. Children are emitted before their
    ''' container, so a tab's contents are set before its SelectedIndex. Other containers, such as a
    ''' Panel, emit only themselves.
    ''' </summary>
    Public Sub ScriptEmitChildControls(ByVal frm As Form, ByVal ctl As Windows.Forms.Control, Optional ByVal omitList As String = "", Optional ByVal bSettings As Boolean = False)
        Dim omitStr As String

        For Each c As Windows.Forms.Control In ctl.Controls
            omitStr = c.Name
            If c.Controls.Count > 0 And (TypeName(c) = "GroupBox" Or TypeName(c) = "TabControl" Or TypeName(c) = "TabPage") Then
                ScriptEmitChildControls(frm, c, omitList, bSettings)
            End If
            ScriptEmitControl(frm, c, omitList, bSettings)
        Next c
    End Sub

    ''' <summary>
    ''' Any top-level control with children is handed to ScriptEmitChildControls, which descends
    ''' only into the three container types it knows.
    ''' </summary>
    Public Sub ScriptEmitFormControls(ByVal frm As Form, Optional ByVal omitList As String = "", Optional ByVal bSettings As Boolean = False)

        For Each c As Windows.Forms.Control In frm.Controls
            If c.Controls.Count > 0 Then ScriptEmitChildControls(frm, c, omitList, bSettings)
            ScriptEmitControl(frm, c, omitList, bSettings)
        Next c
    End Sub

End Module
