Public Class frmConvertCells

    ''' <summary>
    ''' One key shared by the settings menu, settings emission and script emission.
    ''' </summary>
    Private Const SettingsType As String = "ConvertCells" 'Settings and Script

#Region " Initialization & Termination "

    ''' <summary>
    ''' Stays True until Initialize completes; an early False return leaves it set.
    ''' </summary>
    Private Initializing As Boolean = True

    Public Function Initialize() As Boolean
        If Not adFormInitialize(Me, True) Then Return False

        AlwaysOnTop(Me, True)

        ' The macro-record flag is set only around the two emit calls below and cleared right
        ' after, so nothing else on this form runs with it True.
        gMacroRecord = True

        ScriptEmitInit(SettingsType, False)
        ScriptEmitFormLoad(SettingsType, "")

        gMacroRecord = False
        Initializing = False

        Return True
    End Function

    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        adFormDispose(Me, True)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        ' The sheet is reset before the dialog result is set and the form closes.
        oResources.SetCurrentSheet("")

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

#End Region

#Region " Settings & Scripting "

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        ShowSettingsMenu(Me, SettingsType)
    End Sub

    Public Sub EmitSettings(ByVal fil As String)
        Call ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub

#End Region

#Region " Help "

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call DisplayHelpTopic("")
    End Sub

#End Region


#Region " Select Range "

    Public Sub UpdateSelectedRange(ByVal oRange As Microsoft.Office.Interop.Excel.Range)

    End Sub


#End Region
End Class
