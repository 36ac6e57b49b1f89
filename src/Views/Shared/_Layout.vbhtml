<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>@ViewBag.Title - Backoffice</title>
</head>
<body>
    <nav>
        @Html.ActionLink("Home", "Index", "Home") |
        @Html.ActionLink("Funcionários", "Index", "Funcionarios") |
        @Html.ActionLink("Tipos de Artigo", "Index", "TiposArtigo") |
        @Html.ActionLink("Perfil", "Perfil", "Funcionarios") |
        @Html.ActionLink("Login", "Login", "Home")
    </nav>
    <main>
        @RenderBody()
    </main>
</body>
</html>
