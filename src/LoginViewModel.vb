''' <summary>
''' Pairs a username with a password as plain string properties.
''' </summary>
Public Class LoginViewModel
    Public Property Username As String
    Public Property Password As String
End Class
