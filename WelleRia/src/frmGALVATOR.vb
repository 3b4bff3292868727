Partial Friend Class frmGALVATOR
    ''' <summary>
    ''' picAbout and picLogo stay Nothing until InitializeComponent runs; add code after it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
