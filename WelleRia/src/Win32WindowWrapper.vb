''' <summary>
''' Excel's main window, given by its handle, as the owner of the add-in's forms: Show(xlWindow)
''' keeps a form above Excel, and PositionForm centres forms on it.
''' </summary>
Friend Class Win32WindowWrapper
    Implements System.Windows.Forms.IWin32Window

    Private hWnd As IntPtr

    Public Sub New(ByVal Handle As Integer)
        hWnd = New IntPtr(Handle)
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return hWnd
        End Get
    End Property

End Class
