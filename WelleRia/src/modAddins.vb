''' <summary>
''' Reports whether any file matching *.xl* exists in the Extensions subfolder of the user folder,
''' and turns the automation add-in named THISAPP plus ".AddIn" on or off through Excel's AddIns
''' collection. Each switch changes Installed only when it differs, and On Error Resume Next
''' discards any error, such as the add-in not being found.
''' </summary>
Module modAddins

    Public Function AreAnyAddins() As Boolean
        Dim Name As String
        Dim sPath As String

        sPath = PathAppend(UserFolder(), "Extensions", "", "")
        Name = PathAppend(sPath, "*.xl*", "", "")
        Name = Dir(Name, FileAttribute.Normal)
        AreAnyAddins = (Name <> "")

    End Function

    Public Sub InstallAutomationAddin()
        Dim sName As String

        On Error Resume Next

        sName = THISAPP & ".AddIn"

        With AddinModule.ExcelApp.Application.AddIns(sName)
            If Not .Installed Then
                .Installed = True
            End If
        End With
    End Sub

    Public Sub UninstallAutomationAddin()
        Dim sName As String

        On Error Resume Next

        sName = THISAPP & ".AddIn"

        With AddinModule.ExcelApp.Application.AddIns(sName)
            If .Installed Then
                .Installed = False
            End If
        End With
    End Sub

End Module
