' Hosts a stratify grid window whose Initialize restores its saved screen position. Closing saves
' that position, then disposes the form through adFormDispose.
Imports C1.Win.C1FlexGrid

Public Class frmStratifyGrid

	Const SettingsType As String = "frmStratifyGrid"

	Private Initializing As Boolean = True

	Public Function Initialize() As Boolean

		If Not adFormInitialize(Me, False) Then Return False
		RestoreFormPosition(Me, True)
		Initializing = False
		Return True

	End Function

	Private Sub Handle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		SaveFormPosition(Me, True)
		adFormDispose(Me, False)
	End Sub

End Class
