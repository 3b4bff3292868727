Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Text
Imports Microsoft.CodeAnalysis.VisualBasic
Imports System.Reflection

''' <summary>
''' Runs Visual Basic .NET script text, such as a saved settings script (class adScript with a
''' shared function ScriptRun): Compile builds it into an in-memory assembly and InvokeFunction
''' calls a shared function of one of its classes by name.
''' </summary>
Friend Class clsVBNETScript

    Private ScriptAssembly As [Assembly]

    ''' <summary>
    ''' Compiles ScriptText. On a compile error it returns False and leaves the first error in
    ''' gScriptError, gScriptErrorDesc, gScriptErrorText (the script line), gScriptErrorLine and
    ''' gScriptErrorColumn, which are also shown unless bQuiet.
    ''' </summary>
    Public Function Compile(ByVal ScriptText As String, Optional ByVal bQuiet As Boolean = False) As Boolean
        Dim Refs As New List(Of MetadataReference)
        For Each t As Type In {GetType(Object), GetType(Uri), GetType(Microsoft.VisualBasic.Constants)}
            Refs.Add(MetadataReference.CreateFromFile(t.Assembly.Location))
        Next
        Dim Compilation As VisualBasicCompilation = VisualBasicCompilation.Create("adScript" & Guid.NewGuid().ToString("N"), _
            {VisualBasicSyntaxTree.ParseText(ScriptText)}, Refs, New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary))

        Using Image As New IO.MemoryStream
            Dim Result As Emit.EmitResult = Compilation.Emit(Image)
            For Each d As Diagnostic In Result.Diagnostics
                If d.Severity = DiagnosticSeverity.Error Then
                    Dim Position As LinePosition = d.Location.GetLineSpan().StartLinePosition
                    gScriptError = CInt(jwVal(Mid(d.Id, 3)))
                    gScriptErrorDesc = d.GetMessage()
                    gScriptErrorLine = Position.Line + 1
                    gScriptErrorColumn = Position.Character + 1
                    gScriptErrorText = ""
                    Dim Lines() As String = Split(Replace(ScriptText, vbCrLf, vbLf), vbLf)
                    If Position.Line < Lines.Length Then gScriptErrorText = Lines(Position.Line)
                    If Not bQuiet Then ScriptDisplayError()
                    Return False
                End If
            Next
            ScriptAssembly = [Assembly].Load(Image.ToArray())
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Calls the shared function FunctionName of class ClassName in the compiled script with Args and
    ''' returns its result. Names are matched without case, as Visual Basic does.
    ''' </summary>
    Public Function InvokeFunction(ByVal ClassName As String, ByVal FunctionName As String, ByVal ParamArray Args() As Object) As Object
        Dim ScriptClass As Type = ScriptAssembly.GetType(ClassName, True, True)
        Return ScriptClass.InvokeMember(FunctionName, BindingFlags.InvokeMethod Or BindingFlags.Public Or _
            BindingFlags.Static Or BindingFlags.IgnoreCase, Nothing, Nothing, Args)
    End Function

End Class
