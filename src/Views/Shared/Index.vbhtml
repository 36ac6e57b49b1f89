@ModelType IEnumerable(Of Object)
@Code
    ' One table for every model whose properties are Detalhes: the VisivelTabelaBackoffice columns by ShowName.
    Dim tipo = Model.GetType().GetGenericArguments()(0)
    Dim vazio = Activator.CreateInstance(tipo)
    Dim colunas = tipo.GetProperties().Where(Function(p) p.PropertyType.Name = "Detalhes" AndAlso p.GetValue(vazio).VisivelTabelaBackoffice).ToList()
    Dim funcionarios = tipo Is GetType(Funcionario)
    Dim token = Html.AntiForgeryToken()
    ViewBag.Title = tipo.GetField("nomeShow").GetValue(Nothing)
End Code
<h2>@ViewBag.Title</h2>
<p>@Html.ActionLink("Adicionar", "Add")</p>
<table border="1">
    <tr>
        @For Each coluna In colunas
            @<th>@coluna.GetValue(vazio).ShowName</th>
        Next
        <th></th>
    </tr>
    @For Each linha In Model
        Dim id = linha.intId.Value
        @<tr>
            @For Each coluna In colunas
                Dim d = coluna.GetValue(linha)
                @<td>@(If(d.IsCombobox, d.ComboValue.Value, If(TypeOf d.Value Is Boolean, If(d.Value, "Sim", "Não"), d.Value)))</td>
            Next
            <td>
                @Html.ActionLink("Editar", "Edit", New With {.id = id}) |
                <form action="@Url.Action("Delete", New With {.length = Model.Count(), .id = id})" method="post" style="display:inline">@token<button type="submit">Eliminar</button></form>
                @If funcionarios Then
                    @<text>
                    | @Html.ActionLink("Desbloquear", "Unlock", New With {.id = id})
                    | @Html.ActionLink("Artigos do departamento", "ArtigosUser", New With {.id = linha.intIdGrupo.Value})
                    <form action="@Url.Action("ResetPassword")" method="get">
                        <input type="hidden" name="id" value="@id" />
                        <input type="number" name="pin" placeholder="Novo PIN" required />
                        <button type="submit">Reset password</button>
                    </form>
                    </text>
                End If
            </td>
        </tr>
    Next
</table>
