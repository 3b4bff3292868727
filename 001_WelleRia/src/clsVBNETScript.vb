Imports System.CodeDom.Compiler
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
        Dim Params As New CompilerParameters
        Params.GenerateInMemory = True
        Params.GenerateExecutable = False
        Params.ReferencedAssemblies.Add("System.dll")
        Params.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")

        Dim Results As CompilerResults
        Using Provider As New Microsoft.VisualBasic.VBCodeProvider
            Results = Provider.CompileAssemblyFromSource(Params, ScriptText)
        End Using

        For Each e As CompilerError In Results.Errors
            If Not e.IsWarning Then
                gScriptError = CInt(jwVal(Mid(e.ErrorNumber, 3)))
                gScriptErrorDesc = e.ErrorText
                gScriptErrorLine = e.Line
                gScriptErrorColumn = e.Column
                gScriptErrorText = ""
                Dim Lines() As String = Split(Replace(ScriptText, vbCrLf, vbLf), vbLf)
                If e.Line >= 1 And e.Line <= Lines.Length Then gScriptErrorText = Lines(e.Line - 1)
                If Not bQuiet Then ScriptDisplayError()
                Return False
            End If
        Next

        ScriptAssembly = Results.CompiledAssembly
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
