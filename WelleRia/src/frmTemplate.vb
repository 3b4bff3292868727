Public Class frmTemplate

    '' This should be the SettingsType as defined in the script for the template
    Private Const SettingsType As String = "$safeitemrootname$"

    Private Initializing As Boolean = True

    Public Sub New()
        MyBase.New()

        '' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Returns False if either step fails, leaving Initializing True.
    ''' </summary>
    Public Function Initialize() As Boolean

        '' Form initialization
        If Not adFormInitialize(Me, True) Then
            Return False
        End If

        '' adding any pre-initialized formatting or content
        If Not wksSchema.Init("", "", False, False, True) Then Return False

        Initializing = False

        Return True

    End Function

    ''' <summary>
    ''' Runs on every close path, including Cancel and Finished, since both call Close.
    ''' </summary>
    Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        '' if terminating the application we need to Clear Application Objects and Extensions
        adFormDispose(Me, True)
    End Sub

    ''' <summary>
    ''' cmdCancel is the form's CancelButton, so Esc also lands here.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '' you may need to implement special logic in this control method if user
        '' fails to enter required info and might want to retry without problems
        '' if not then you may override, hide, delete, perform actions instead.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' cmdDone is the AcceptButton, so Enter also lands here.
    ''' </summary>
    Public Sub cmdDone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDone.Click
        '' you should at this point have undertaken a control validation to see
        '' if this form (or related extensions) is complete and ready to return
        '' or if more info/action is required from this or related forms.
        oResources.SetCurrentSheet("")
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        '' if you have individual settings passed to engine in PropertyGroup attributes
        '' then you should implement a settings method and/or button to load current
        '' settings and allow the user to change entries.
        ShowSettingsMenu(Me, SettingsType)
    End Sub
    ''' <summary>
    ''' Writes this form's settings under SettingsType to fil.
    ''' </summary>
    Public Sub EmitSettings(ByVal fil As String)
        ScriptEmitFormSettings(Me, SettingsType, fil, "", True)
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        '' will show template Help topic
        DisplayHelpTopic("")
    End Sub

End Class
