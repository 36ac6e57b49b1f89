Imports System.Web.Mvc

Public Class HomeController
    Inherits System.Web.Mvc.Controller

    Function Index() As ActionResult
        Return View()
    End Function

    Function About() As ActionResult
        ViewData("Message") = "Your application description page."

        Return View()
    End Function

    Function Contact() As ActionResult
        ViewData("Message") = "Your contact page."

        Return View()
    End Function

    Function Login() As ActionResult
        Return View()
    End Function

    <HttpPost>
    Function Login(model As LoginViewModel) As ActionResult
        ' Fetches Funcionario models through GenericRepository with the clause "WHERE bitEliminado
        ' = 0", then takes the first one whose username matches case-insensitively and whose
        ' password matches with VB's = operator; Convert.ToString turns a Nothing Value into an
        ' empty string.
        Dim funcionario = Repositories.GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE bitEliminado = 0").FirstOrDefault(Function(f) String.Equals(Convert.ToString(f.stringUsername.Value), model.Username, StringComparison.OrdinalIgnoreCase) AndAlso Convert.ToString(f.stringPassword.Value) = model.Password)
        If funcionario Is Nothing Then
            ViewData("Message") = "Username ou password errados."
            Return View(model)
        End If
        ' These Session entries are written only after a match is found, and the redirect then
        ' sends the user to Index.
        Session("intId") = funcionario.intId.Value
        Session("Username") = funcionario.stringUsername.Value
        Session("Password") = funcionario.stringPassword.Value
        Return RedirectToAction("Index")
    End Function
End Class
