@ModelType LoginViewModel
@Code
    ViewBag.Title = "Login"
End Code
<h2>Login</h2>
<p>@ViewData("Message")</p>
@Using Html.BeginForm("Login", "Home", FormMethod.Post)
    @<p>@Html.LabelFor(Function(m) m.Username) @Html.TextBoxFor(Function(m) m.Username, New With {.required = "required"})</p>
    @<p>@Html.LabelFor(Function(m) m.Password) @Html.PasswordFor(Function(m) m.Password, New With {.required = "required"})</p>
    @<button type="submit">Entrar</button>
End Using
