''' <summary>
''' Turns a product label string into one instance of a matching label form, then copies that form's
''' caption, icon and images onto other forms. InitWhiteLabel reads the label from the "main"
''' resource variable, while SetWhiteLabel takes it from the caller; both reset state first and must
''' run before the other routines. Those routines fall back to THISAPP and default images while
''' frmWhiteLabel is Nothing. Target forms and the label form are untyped, so member access is
''' late-bound, and most routines mute resulting errors with On Error Resume Next.
''' </summary>
Module modWhiteLabel


    ''' <summary>
    ''' Holds "IA" unless a known label was chosen, then that label text.
    ''' </summary>
    Public WhiteLabelProductCode As String
    ''' <summary>
    ''' Declared without a type, so it is Object; it is Nothing when no known label is active, which
    ''' is the state every setter and getter tests.
    ''' </summary>
    Public frmWhiteLabel
    ''' <summary>
    ''' Last label given to a selection routine; the ribbon lookups compare it after lower-casing.
    ''' </summary>
    Private wl As String

    Public Const img_adHelpGallery As Integer = 0
    Public Const img_adHelpGalleryMELRILIX As Integer = 1
    Public Const img_adHelpGalleryMELRILIXCan As Integer = 2
    Public Const img_adHelpGalleryMELRILIXCorp As Integer = 3
    Public Const img_adHelpGalleryGALVATOR As Integer = 4


    Public Sub InitWhiteLabel()
        On Error Resume Next

        ' Resetting first means an unrecognised label leaves the default "IA" code with no label
        ' form.
        frmWhiteLabel = Nothing
        WhiteLabelProductCode = "IA"

        ' If this read raises an error, Resume Next skips the assignment and wl keeps its earlier
        ' value, which is still matched below.
        wl = oResources.Variables("main").GetItemValue("label")

        ' Case-sensitive, so "galvator" would fall through to the defaults.
        Select Case wl

            Case "GALVATOR"
                frmWhiteLabel = New frmGALVATOR
                WhiteLabelProductCode = wl

            Case "MELRILIX"
                frmWhiteLabel = New frmMELRILIX
                WhiteLabelProductCode = wl

            Case "MELRILIXCorp"
                frmWhiteLabel = New frmMELRILIXCorp
                WhiteLabelProductCode = wl

            Case "MELRILIXAus"
                frmWhiteLabel = New frmMELRILIXAus
                WhiteLabelProductCode = wl

            Case "MELRILIXAsia"
                frmWhiteLabel = New frmMELRILIXAsia
                WhiteLabelProductCode = wl

        End Select

        DebugPrint("ProductLabel: " & WhiteLabelProductCode)

    End Sub

    ''' <summary>
    ''' Same selection as InitWhiteLabel for a caller-supplied label; only the debug prefix differs.
    ''' </summary>
    Public Sub SetWhiteLabel(ByVal newWL As String)
        On Error Resume Next

        frmWhiteLabel = Nothing
        WhiteLabelProductCode = "IA"

        wl = newWL

        Select Case wl

            Case "GALVATOR"
                frmWhiteLabel = New frmGALVATOR
                WhiteLabelProductCode = wl

            Case "MELRILIX"
                frmWhiteLabel = New frmMELRILIX
                WhiteLabelProductCode = wl

            Case "MELRILIXCorp"
                frmWhiteLabel = New frmMELRILIXCorp
                WhiteLabelProductCode = wl

            Case "MELRILIXAus"
                frmWhiteLabel = New frmMELRILIXAus
                WhiteLabelProductCode = wl

            Case "MELRILIXAsia"
                frmWhiteLabel = New frmMELRILIXAsia
                WhiteLabelProductCode = wl

        End Select

        DebugPrint("ProductCode: " & WhiteLabelProductCode)

    End Sub

    ''' <summary>
    ''' Matches on form name only. This list includes "frmMELRILIXCan", which neither selection
    ''' routine creates.
    ''' </summary>
    Public Function IsWhiteLabelForm(ByVal frmName As String) As Boolean

        Dim bReturn As Boolean = False
        Select Case frmName
            Case "frmMELRILIX", "frmMELRILIXCorp", "frmMELRILIXCan", "frmGALVATOR", "frmMELRILIXAsia", "frmMELRILIXAus"
                bReturn = True
        End Select
        Return bReturn

    End Function
    ''' <summary>
    ''' A label form without Icon raises an error that Resume Next ignores, leaving frm's icon as it
    ''' was.
    ''' </summary>
    Public Sub SetWhiteLabelIcon(ByVal frm)
        On Error Resume Next
        If frmWhiteLabel Is Nothing Then Exit Sub

        frm.Icon = frmWhiteLabel.Icon

    End Sub

    Public Sub SetWhiteLabelAboutForm(ByVal frm)
        On Error Resume Next
        If Not frmWhiteLabel Is Nothing Then
            frm.picAbout.image = frmWhiteLabel.picAbout.image
            Dim wlerr = Err.Description
            ' aaMsg gets message number 1746 along with the literal "About ", and the label form's
            ' caption is appended.
            frm.text = aaMsg(1746, "About ") & frmWhiteLabel.Text
        Else
            frm.text = aaMsg(1746, "About ") & THISAPP
        End If

    End Sub
    Public Sub SetWhiteLabelShortcutsForm(ByVal frm)
        ' Unlike its neighbours this routine has no On Error Resume Next, so a late-bound failure
        ' propagates to the caller.
        If Not frmWhiteLabel Is Nothing Then
            frm.text = frmWhiteLabel.text & " " & aaMsg(2961, "Shortcuts")
        Else
            frm.text = THISAPP & " " & aaMsg(2961, "Shortcuts")
        End If
    End Sub

    Public Sub SetWhiteLabelRegisterForm(ByVal frm)
        On Error Resume Next
        If Not frmWhiteLabel Is Nothing Then
            frm.picAbout.image = frmWhiteLabel.picAbout.image
            ' Any non-zero Err.Number counts as true, so a failed image copy goes to
            ' MsgBoxDebugPrint.
            If Err.Number Then
                MsgBoxDebugPrint(Err.Description, MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub


    Public Sub SetWhiteLabelMsgBoxForm(ByVal frm)
        On Error Resume Next
        If Not frmWhiteLabel Is Nothing Then
            frm.picLogo.Image = frmWhiteLabel.picLogo.Image
            frm.text = frmWhiteLabel.text
        End If
    End Sub

    Public Sub SetWhiteLabelfrmDoubleClickSortsConfirmForm(ByVal frm)
        On Error Resume Next
        If Not frmWhiteLabel Is Nothing Then
            frm.picLogo.image = frmWhiteLabel.picLogo.image
        End If
    End Sub

    Public Sub SetWhiteLabelfrmConfirmCantUndo(ByVal frm)
        On Error Resume Next
        If Not frmWhiteLabel Is Nothing Then
            frm.picLogo.image = frmWhiteLabel.picLogo.image
        End If
    End Sub

    Public Function GetWhiteLabelAppName() As String
        On Error Resume Next
        ' Default result, replaced below by the label form's caption whenever one exists.
        GetWhiteLabelAppName = THISAPP
        If Not frmWhiteLabel Is Nothing Then
            GetWhiteLabelAppName = frmWhiteLabel.Text
        End If
    End Function

    Public Function GetWhiteLabelHelpRibbonIcon() As Integer
        GetWhiteLabelHelpRibbonIcon = img_adHelpGallery
        If Not frmWhiteLabel Is Nothing Then
            ' LCase lets "GALVATOR" from the selection routines match "galvator"; without a label
            ' form the default index comes back regardless of wl.
            Select Case LCase(wl)
                Case "melrilix", "cchaus", "cchasia"
                    GetWhiteLabelHelpRibbonIcon = img_adHelpGalleryMELRILIX
                Case "cchcan"
                    GetWhiteLabelHelpRibbonIcon = img_adHelpGalleryMELRILIXCan
                Case "cchcorp"
                    GetWhiteLabelHelpRibbonIcon = img_adHelpGalleryMELRILIXCorp
                Case "galvator"
                    GetWhiteLabelHelpRibbonIcon = img_adHelpGalleryGALVATOR
            End Select
        End If
    End Function
    Public Function GetWhiteLabelHelpRibbonImage() As Bitmap
        ' Same mapping as GetWhiteLabelHelpRibbonIcon but returning the bitmap, so the two Select
        ' lists stay paired.
        GetWhiteLabelHelpRibbonImage = Resources.ADXL32_ribbon
        If Not frmWhiteLabel Is Nothing Then
            Select Case LCase(wl)
                Case "melrilix", "cchaus", "cchasia"
                    GetWhiteLabelHelpRibbonImage = Resources.MELRILIX32_ribbon
                Case "cchcan"
                    GetWhiteLabelHelpRibbonImage = Resources.MELRILIXCan32_ribbon
                Case "cchcorp"
                    GetWhiteLabelHelpRibbonImage = Resources.MELRILIXCorp32_ribbon
                Case "galvator"
                    GetWhiteLabelHelpRibbonImage = Resources.GALVATOR32_ribbon
            End Select
        End If
    End Function

End Module
