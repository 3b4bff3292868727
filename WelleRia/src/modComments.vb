Option Explicit On

Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Cell notes, which carry the add-in's audit trail. A result sheet's note starts with THISAPP and
''' the command, then "From Book!Sheet" and more lines, and ends with "//".
''' </summary>
Module modComments

    ''' <summary>
    ''' The CommentLogging option: every note added is also logged in its workbook's comments.
    ''' </summary>
    Public bCommentLogging As Boolean = False

    ''' <summary>
    ''' Gives cell sRange the note sComment. An earlier note is replaced, or with bAppend kept, with
    ''' the new text after it, so the cell keeps the trail of the commands applied to it. With
    ''' bCommentLogging a dated line naming the cell and the note's first line is added to the
    ''' workbook's Comments document property.
    ''' </summary>
    Public Sub xlAddComment(ByVal Sheet As Worksheet, ByVal sRange As String, ByVal sComment As String, Optional ByVal bAppend As Boolean = False)
        Dim sOld As String
        Dim sLog As String = ""
        Dim oProp As Object
        On Error Resume Next
        sOld = xlComment(Sheet, sRange)
        xlDeleteComment(Sheet, sRange)
        If bAppend And sOld <> "" Then
            Sheet.Range(sRange).AddComment(sOld & vbLf & sComment)
        Else
            Sheet.Range(sRange).AddComment(sComment)
        End If
        If bCommentLogging Then
            oProp = Sheet.Parent.BuiltinDocumentProperties("Comments")
            ' Reading a property that was never set fails, which leaves the log empty.
            sLog = oProp.Value
            oProp.Value = sLog & Format(Now, "yyyy/MM/dd HH:mm") & " " & Sheet.Name & "!" & sRange & " " & Split(sComment, vbLf)(0) & vbLf
        End If
    End Sub

    Public Sub xlDeleteComment(ByVal Sheet As Worksheet, ByVal sRange As String)
        On Error Resume Next
        Sheet.Range(sRange).ClearComments()
    End Sub

    ''' <summary>
    ''' The text of the note of cell sRange, or "" when it has none.
    ''' </summary>
    Public Function xlComment(ByVal Sheet As Worksheet, ByVal sRange As String) As String
        Dim oComment As Comment
        xlComment = ""
        On Error Resume Next
        oComment = Sheet.Range(sRange).Comment
        If oComment IsNot Nothing Then xlComment = oComment.Text()
    End Function

    ''' <summary>
    ''' The notes of the sheet: element 0 holds their count, and elements 1 on hold each note as its
    ''' cell address, a line feed and its text.
    ''' </summary>
    Public Function xlGetComments(ByVal Sheet As Worksheet) As Object()
        Dim aComments() As Object = {0}
        Dim i As Integer = 0
        Try
            ReDim aComments(Sheet.Comments.Count)
            For Each oComment As Comment In Sheet.Comments
                i = i + 1
                aComments(i) = oComment.Parent.Address(False, False) & vbLf & oComment.Text()
            Next
        Catch ex As Exception
            DebugPrint("xlGetComments(" & Sheet.Name & "): " & ex.Message)
        End Try
        aComments(0) = i
        Return aComments
    End Function

    ''' <summary>
    ''' What an audit-trail note gives for sName: the rest of its first line that starts with sName
    ''' followed by a space, ":" or "=", trimmed. "WelleRia Sort" gives "Sort" for THISAPP and "From
    ''' Book1!Data" gives "Book1!Data" for "From". Returns "" when no line has it.
    ''' </summary>
    Public Function xlAddinComment(ByVal sName As String, ByVal sComment As String) As String
        For Each sLine As String In Split(Replace(sComment, vbCr, ""), vbLf)
            If Len(sLine) > Len(sName) And InStr(1, sLine, sName, vbTextCompare) = 1 And InStr(" :=", Mid(sLine, Len(sName) + 1, 1)) > 0 Then
                Return Trim(Mid(sLine, Len(sName) + 1).TrimStart(" "c, ":"c, "="c))
            End If
        Next
        Return ""
    End Function

End Module
