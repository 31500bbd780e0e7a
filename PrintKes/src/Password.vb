''' <summary>
''' The type the tests cast the password dialog to; its body here declares no members.
''' </summary>
Public Class Password

End Class
