''' <summary>
''' The Standby class body declares no fields, properties or methods.
''' </summary>
Public Class Standby

End Class
