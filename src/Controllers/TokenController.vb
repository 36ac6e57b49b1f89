Imports System.Text
Imports System.Web.Mvc
Imports Microsoft.IdentityModel.Tokens
Imports System.IdentityModel.Tokens.Jwt

Namespace Controllers
Public Class TokenController
    Inherits Controller

    ' Purpose: Validate the token received in the request header
    <HttpGet, Route("api/token/validate")>
    Function Validate() As ActionResult

        ' Getting the Authorization header from the incoming request
        Dim authHeader As String = Request.Headers("Authorization")

        ' Check if the token is valid
        If ValidateToken(authHeader) Then
            ' If valid, answer with a 200 ok
            Return Content("Token is valid.")
        Else
            ' If invalid, respond with a 401 Unauthorized status code and a message
            Response.StatusCode = 401
            Return Content("Invalid token.")
        End If
    End Function

    ' Purpose: Validate the JWT token given as parameter
    Private Function ValidateToken(token As String) As Boolean

        ' Create instances to work with JWT tokens and secret keys
        Dim tokenHandler As New JwtSecurityTokenHandler()
        Dim secretKey As New SymmetricSecurityKey(Encoding.UTF8.GetBytes("JWT_SECRET_PLACEHOLDER_0000000000"))

        ' If token starts with bearer then remove that from it
        If token IsNot Nothing AndAlso token.StartsWith("Bearer ") Then
            token = token.Substring(7)
        End If

        ' Set validation parameters for the token
        Dim validationParameters As New TokenValidationParameters() With {
            .ValidateIssuer = False, ' Whether to validate the issuer (server)
            .ValidateAudience = False, ' Whether to validate the audience
            .ValidateLifetime = True, ' Whether to validate the token's expiration time
            .IssuerSigningKey = secretKey ' The secret key to verify the token's signature
        }

        Try
            ' Validate the token with the given parameters and secret key
            tokenHandler.ValidateToken(token, validationParameters, Nothing)
            Return True ' If validation succeeds, the token is valid
        Catch ex As SecurityTokenException
            ' If validation fails due to a token exception
            Console.WriteLine("Token validation failed. Exception: " & ex.Message)
            Return False ' The token is not valid
        Catch ex As Exception
            ' For other exceptions (like unexpected errors)
            Console.WriteLine("An unexpected error occurred: " & ex.Message)
            Return False ' The token is not valid
        End Try

    End Function
End Class
End Namespace
