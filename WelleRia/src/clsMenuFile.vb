' Declares an empty class; late binding is allowed, variable declarations are required.
Option Strict Off
Option Explicit On
Friend Class clsMenuFile
	
End Class
