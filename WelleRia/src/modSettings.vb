' Shows the settings dialogs for one settings type: load, save, or a menu opened over the calling
' form. Each routine stores the type in the shared SettingType before building its dialog.
' LoadSettings clears Settings first, and after an OK result passes SettingDesc and Settings to
' ScriptRun, so these module-level values carry the chosen entry out of the dialog.
Option Strict Off
Option Explicit On

Module modSettings
    Public gLoadingSettings As Boolean
    Public Settings As String
    Public SettingType As String
    Public SettingDesc As String, SettingFile As String, SettingPath As String

    Public Sub LoadSettings(ByVal SettingsType As String)

        Dim Frm As frmSettingsLoad


        ' LABEL: Reset Settings Variable here..


        Settings = ""


        SettingType = SettingsType

        '  LABEL: Put the form into load mode and show it..

        Frm = New frmSettingsLoad

        PositionForm(Frm, 0)
        With Frm

            If .Initialize Then
                If bVBIDE Then
                    .TopMost = True
                End If
                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    '  LABEL: Run the settings after unload

                    gLoadingSettings = True
                    ' gLoadingSettings is true only while ScriptRun runs, so it marks the time
                    ' when loaded settings are being replayed.
                    ScriptRun(SettingDesc, Settings)
                    gLoadingSettings = False
                End If

            Else

                .Close()

                ' When Initialize fails, the dialog is closed and a message is built from two
                ' aaMsg entries around the type, giving "No " & SettingType & " Settings Found"
                ' with the default texts.
                jwMsgBox(aaMsg(2574, "No ", False) & SettingType & aaMsg(2575, " Settings Found", False), True)

            End If

        End With
        Frm.Dispose()


    End Sub
    Public Sub SaveSettings(ByVal frm As System.Windows.Forms.Form, ByVal SettingsType As String)

        Dim Frm2 As frmSettingsSave

        ' While gMacroRecord is set, this returns at once: SettingType is left unchanged and no
        ' dialog appears.
        If gMacroRecord Then Exit Sub

        SettingType = SettingsType

        '  LABEL: Put the form into save mode and show it..

        Frm2 = New frmSettingsSave

        PositionForm(Frm2, 0)
        With Frm2
            .frm = frm
            If .Initialize Then
                If bVBIDE Then
                    .TopMost = True
                End If
                .ShowDialog()
            Else
                .Close()
            End If
        End With

    End Sub

    Public Sub ShowSettingsMenu(ByVal frm As System.Windows.Forms.Form, ByVal SettingsType As String)

        Dim frmx As frmSettings
        Dim formwnd As System.Windows.Forms.Form

        SettingType = SettingsType
        formwnd = frm

        '  LABEL: Put the form into menu mode and show it..

        frmx = New frmSettings
        PositionForm(frmx, 0)
        With frmx
            .sType = SettingsType
            .frm = frm

            If .Initialize Then

                If bVBIDE Then
                    .TopMost = True
                End If
                .ShowDialog(formwnd)
            Else
                .Close()
            End If
        End With
        ' Once the modal menu closes, the calling form is shown and selected again and adDoEvents
        ' is called, so that form gets focus back.
        frm.Show()
        frm.Select()
        adDoEvents((-1))

    End Sub

End Module
