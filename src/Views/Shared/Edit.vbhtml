@ModelType Object
@Code
    ' One form for every model whose properties are Detalhes: on Add the IsAdicionar fields, posted to
    ' AdicionarRegisto; on Edit the IsEditavel ones and the hidden id, posted to Update.
    Dim tipo = Model.GetType()
    Dim prefixo As String = tipo.GetField("prefixo").GetValue(Nothing)
    Dim adicionar = ViewContext.RouteData.Values("action").ToString() = "Add"
    Dim accao = If(adicionar, "AdicionarRegisto", "Update")
    Dim comImagem = adicionar AndAlso ViewContext.Controller.GetType().GetMethod(accao).GetParameters().Any(Function(p) p.Name = "imageFile")
    ViewBag.Title = If(adicionar, "Adicionar", "Editar") & " - " & tipo.GetField("nomeShow").GetValue(Nothing)
End Code
<h2>@ViewBag.Title</h2>
<form action="@Url.Action(accao)" method="post" enctype="multipart/form-data">
    @If Not adicionar Then
        @<input type="hidden" name="@(prefixo).intId" value="@Model.intId.Value" />
    End If
    @For Each p In tipo.GetProperties().Where(Function(x) x.PropertyType.Name = "Detalhes")
        Dim d = p.GetValue(Model)
        Dim nome = prefixo & "." & p.Name
        If (adicionar AndAlso d.IsAdicionar) OrElse (Not adicionar AndAlso d.IsEditavel) Then
            @<p>
                <label for="@nome">@d.ShowName</label>
                @If d.IsCombobox Then
                    @<select name="@nome" id="@nome" required="@d.IsRequired">
                        <option value=""></option>
                        @For Each opcao In SQLQueryRepository.getCustomDataFromSQL("SELECT intId, " & d.ComboRowShow & " FROM " & d.ComboTable & " WHERE bitEliminado = 0")
                            @<option value="@opcao(0)" selected="@(Convert.ToString(opcao(0)) = Convert.ToString(d.Value))">@opcao(1)</option>
                        Next
                    </select>
                ElseIf p.Name.StartsWith("bit") Then
                    @Html.CheckBox(nome, CBool(If(d.Value, False)))
                Else
                    @<input type="@(If(p.Name.StartsWith("int"), "number", If(p.Name.Contains("Password"), "password", "text")))" name="@nome" id="@nome" value="@d.Value" required="@d.IsRequired" />
                End If
            </p>
        End If
    Next
    @If comImagem Then
        @<p><label for="imageFile">Imagem</label> <input type="file" name="imageFile" id="imageFile" accept="image/*" /></p>
    End If
    <p id="aviso"></p>
    <button type="submit">Guardar</button>
</form>
@If adicionar AndAlso tipo Is GetType(Funcionario) Then
    @<script>
        document.getElementById('Funcionarios.stringUsername').addEventListener('input', function () {
            fetch('@Url.Action("CheckUsername")?username=' + encodeURIComponent(this.value))
                .then(function (r) { return r.json(); })
                .then(function (existe) { document.getElementById('aviso').textContent = existe ? 'Este username já existe.' : ''; });
        });
    </script>
End If
