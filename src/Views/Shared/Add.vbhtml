@ModelType Object
@Code
    ViewBag.Title = "Adicionar - " & Model.GetType().GetField("nomeShow").GetValue(Nothing)
End Code
@Html.Partial("Edit", Model)
