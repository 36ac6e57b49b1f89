@Code
    ViewBag.Title = "Perfil"
End Code
<h2>Perfil</h2>
@If Session("intId") Is Nothing Then
    @<p>Faça @Html.ActionLink("login", "Login", "Home") para alterar a sua password.</p>
Else
    @<p>Utilizador: @Session("Username")</p>
    @<form action="@Url.Action("UpdatePerfil")" method="post">
        <input type="hidden" name="Funcionarios.intId" value="@Session("intId")" />
        <p><label for="password">Nova password</label> <input type="password" id="password" name="Funcionarios.stringPassword" required /></p>
        <button type="submit">Guardar</button>
    </form>
End If
