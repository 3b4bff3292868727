''' <summary>
''' Friend form class whose body declares no members or handlers.
''' </summary>
Friend Class frmMELRILIXAus

End Class
