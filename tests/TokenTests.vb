Imports System.IdentityModel.Tokens.Jwt
Imports System.Text
Imports System.Web
Imports BackofficeValdevioVending.Controllers
Imports Microsoft.IdentityModel.Tokens

' Job 11: GET api/token/validate with a Bearer token.
Public Class TokenTests
    ''' <summary>
    ''' Builds an HS256-signed JWT with a single "sub" claim. Its validity window runs from two
    ''' hours before the expiry up to the expiry.
    ''' </summary>
    Private Shared Function Token(chave As String, expira As DateTime) As String
        Dim assinatura As New SigningCredentials(New SymmetricSecurityKey(Encoding.UTF8.GetBytes(chave)), SecurityAlgorithms.HmacSha256)
        ' With expira = now − 10 min, the window is now − 2 h 10 min to now − 10 min, so the token
        ' is already expired.
        Return New JwtSecurityTokenHandler().WriteToken(New JwtSecurityToken(claims:={New System.Security.Claims.Claim("sub", "maquina1")}, notBefore:=expira.AddHours(-2), expires:=expira, signingCredentials:=assinatura))
    End Function

    Private Shared Function Validar(autorizacao As String) As String
        Dim controlador As New TokenController()
        Dim contexto = BaseDadosFixture.Pedido(controlador)
        If autorizacao IsNot Nothing Then
            Dim cabecalhos = contexto.Request.Headers
            ' Request headers are normally read-only, so the non-public IsReadOnly flag is cleared
            ' before Add.
            GetType(System.Collections.Specialized.NameObjectCollectionBase).GetProperty("IsReadOnly", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(cabecalhos, False)
            cabecalhos.Add("Authorization", autorizacao)
        End If
        Dim resposta = CType(controlador.Validate(), ContentResult)
        ' Joins the HTTP status and the response body, for example "200 Token is valid.".
        Return contexto.Response.StatusCode & " " & resposta.Content
    End Function

    <Fact>
    Public Sub TokenValidoDa200()
        Assert.Equal("200 Token is valid.", Validar("Bearer " & Token("JWT_SECRET_PLACEHOLDER_0000000000", DateTime.UtcNow.AddMinutes(10))))
    End Sub

    <Fact>
    Public Sub TokenExpiradoDeOutraChaveMalFormadoOuNenhumDa401()
        Assert.Equal("401 Invalid token.", Validar("Bearer " & Token("JWT_SECRET_PLACEHOLDER_0000000000", DateTime.UtcNow.AddMinutes(-10))))
        ' Correctly shaped, but signed with a different key, so the signature check fails.
        Assert.Equal("401 Invalid token.", Validar("Bearer " & Token("outra-chave-com-tamanho-suficiente-00", DateTime.UtcNow.AddMinutes(10))))
        ' Two segments only, so this is not a well-formed JWT.
        Assert.Equal("401 Invalid token.", Validar("Bearer abc.def"))
        Assert.Equal("401 Invalid token.", Validar(Nothing))
    End Sub
End Class
