' Opens the compiled help file named by HELPFILE, either at its start or at one topic. The topic
' comes from the argument, or else from the shared HelpTopic. It is passed through xlateHelpTopic,
' which maps it through a language index file loaded once into HelpIndex and kept for later calls.
Imports System.Windows.Forms

Module modHelpUtils
    Public HELPFILE As String
    Public HelpTopic As String
    ''' <summary>
    ''' Stays Nothing until the first translation with a language prefix, and also when the index
    ''' file has fewer than three lines.
    ''' </summary>
    Private HelpIndex As Collection = Nothing

    Public Sub DisplayHelpContents()
        Dim chmFile As String

        chmFile = HELPFILE
        System.Windows.Forms.Help.ShowHelp(Nothing, chmFile)
    End Sub
    Public Sub DisplayHelpTopic(Optional ByVal chmTopic As String = "")
        Dim chmFile As String

        chmFile = HELPFILE
        ' An empty argument falls back to HelpTopic; if both are empty, the file opens without a
        ' topic.
        If chmTopic = "" Then
            If HelpTopic = "" Then
                Help.ShowHelp(Nothing, chmFile)
            Else
                Help.ShowHelp(Nothing, chmFile, HelpNavigator.Topic, xlateHelpTopic(HelpTopic))
            End If
        Else
            Help.ShowHelp(Nothing, chmFile, HelpNavigator.Topic, xlateHelpTopic(chmTopic))
        End If
    End Sub
    Private Function xlateHelpTopic(ByVal topic As String) As String
        Dim sFile As String
        ' With no prefix or no topic, the topic is returned unchanged and no file is read.
        If LanguagePrefix = "" Or topic = "" Then
            xlateHelpTopic = topic
            Exit Function
        End If

        If HelpIndex Is Nothing Then
            sFile = PathAppend(ProductPath, THISAPP & ".HelpIndex." & LanguagePrefix & ".txt", "", "")

            Dim aHelpIndex() As String
            aHelpIndex = TextToArray(LoadTextFile(sFile, "", False))
            Dim nUB As Integer = aHelpIndex.GetUpperBound(0)
            If nUB > 1 Then
                HelpIndex = New Collection
                Dim aParts() As String
                ' Element 0 is skipped. Only lines with exactly three comma fields count: in
                ' "a,b,c", topic b maps to c. A repeated b keeps its first mapping.
                For i = 1 To nUB
                    aParts = Split(aHelpIndex(i), ",")
                    If aParts.GetUpperBound(0) = 2 AndAlso Not HelpIndex.Contains(aParts(1)) Then
                        HelpIndex.Add(aParts(2), aParts(1))
                    End If
                Next i
            End If
        End If
        Dim sTmp As String
        Try
            ' The lookup throws when the topic is not a key or HelpIndex is Nothing; the catch
            ' then returns the topic untranslated.
            sTmp = CType(HelpIndex(topic), String)
            Return sTmp
        Catch ex As Exception
            xlateHelpTopic = topic
        End Try
    End Function
End Module
