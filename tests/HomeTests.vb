
Public Class HomeTests
    <Fact>
    Public Sub AboutEContactMostramASuaMensagem()
        Dim controlador As New HomeController()
        Assert.Equal("Your application description page.", CType(controlador.About(), ViewResult).ViewData("Message"))
        Assert.Equal("Your contact page.", CType(controlador.Contact(), ViewResult).ViewData("Message"))
    End Sub
End Class
