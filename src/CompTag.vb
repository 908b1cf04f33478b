''' <summary>
''' A company in the setup dialog's list: the list shows its name, and Tag hands back its connection string.
''' </summary>
Public Class CompTag
    Private ReadOnly sName As String
    Public ReadOnly Tag As String

    Public Sub New(ByVal name As String, ByVal connectionString As String)
        sName = name
        Tag = connectionString
    End Sub

    Public Overrides Function ToString() As String
        Return sName
    End Function
End Class
