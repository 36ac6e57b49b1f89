Imports System.Data.SqlClient
Imports System.Web.Mvc
Imports System.Web
Imports BackofficeValdevioVending.Repositories

Namespace Controllers
''' <summary>
''' Controller for the employee records in tbl_Funcionarios, plus the per-group article rules in
''' tbl_ArtigosPorGrupo and their start-date rows in tbl_ArtigosPorGrupoValidade. Page actions
''' return views or redirects, while the article-rule actions return JSON for use from client
''' script.
''' </summary>
Public Class FuncionariosController
    Inherits Controller

    ''' <summary>
    ''' Passes no model, so the view must get the current user's data from elsewhere.
    ''' </summary>
    Function Perfil() As ActionResult
        Return View()
    End Function


    ''' <summary>
    ''' Lists only employees whose bitEliminado flag is 0, sorted by full name.
    ''' </summary>
    Function Index() As ActionResult
        Dim tableName As String = "tbl_Funcionarios"
        ' This text is handed to GenericRepository as the clause that follows the table name, so
        ' it must hold valid SQL filtering and ordering syntax.
        Dim customQuery As String = "WHERE bitEliminado = 0 ORDER BY stringNomeCompleto"
        Dim FuncionarioList = GenericRepository.GetModelsFromTable(Of Funcionario)(tableName, customQuery)
        Return View(FuncionarioList)
    End Function

    Function Edit(id As Integer) As ActionResult
        ' FirstOrDefault yields Nothing when no row has this intId, and the Else branch below
        ' turns that into the Error view.
        Dim Funcionario = GenericRepository.GetModelsFromTable(Of Funcionario)("tbl_Funcionarios", "WHERE intId = " & id).FirstOrDefault()

        ' Check if Funcionario is not nothing
        If Funcionario IsNot Nothing Then
            ' Pass the retrieved Funcionario to the view
            Return View(Funcionario)
        Else
            ' Handle the case when the requested Funcionario is not found
            Return View("Error")
        End If
    End Function
    ''' <summary>
    ''' Hands the form an empty Funcionario so the fields have a model to bind to; nothing is saved
    ''' here.
    ''' </summary>
    Function Add() As ActionResult
        Dim Funcionario As New Funcionario
        Return View(Funcionario)
    End Function
    ''' <summary>
    ''' Only POSTs carrying a valid anti-forgery token reach this action, so the calling form must
    ''' render the token.
    ''' </summary>
    <HttpPost, ValidateAntiForgeryToken>
    Function Delete(id As Integer) As ActionResult
        SQLQueryRepository.deleteRow("tbl_Funcionarios", "intId", id)
        Return RedirectToAction("Index")
    End Function

    ''' <summary>
    ''' Sets bitIsLoggedIn back to 0 for one employee, then returns to the list.
    ''' </summary>
    Function Unlock(id As Integer) As ActionResult
        ' getCustomDataFromSQL is used here to run an UPDATE, and its result is ignored.
        SQLQueryRepository.getCustomDataFromSQL("UPDATE tbl_Funcionarios SET bitIsLoggedIn = 0 WHERE intId =" & id)
        Return RedirectToAction("Index")
    End Function

    ''' <summary>
    ''' The new PIN arrives as an Integer, so leading zeros are lost: a posted "0123" binds as 123
    ''' and is stored as 123.
    ''' </summary>
    Function ResetPassword(id As Integer, pin As Integer) As ActionResult
        SQLQueryRepository.getCustomDataFromSQL("UPDATE tbl_Funcionarios SET bitPasswordReset = 1, intPin = " & pin & " WHERE intId =" & id)
        Return RedirectToAction("Index")
    End Function

    <HttpPost>
    Function Update(formValues As FormCollection) As ActionResult

        ' UpdateRow reports success as a Boolean, and False sends the user to the Error view
        ' instead of back to the list.
        If GenericRepository.UpdateRow(Of Funcionario)(formValues, "tbl_Funcionarios") Then
            ' Redirect to the Index action if the update is successful
            Return RedirectToAction("Index")
        Else
            ' Handle the case when the update fails, e.g., display an error message
            Return View("Error")
        End If

    End Function
    <HttpPost>
    Function UpdatePerfil(formValues As FormCollection) As ActionResult

        ' Uses the same UpdateRow path as Update but returns to the profile page.
        If GenericRepository.UpdateRow(Of Funcionario)(formValues, "tbl_Funcionarios") Then
            ' Takes the second posted value by position, not by name, and stores it in the session
            ' as the password. Reordering the fields in the profile form changes which value lands
            ' in the session.
            System.Web.HttpContext.Current.Session("Password") = formValues.Item(1)
            ' Redirect to the Perfil action if the update is successful
            Return RedirectToAction("Perfil")
        Else
            ' Handle the case when the update fails, e.g., display an error message
            Return View("Error")
        End If


    End Function
    ''' <summary>
    ''' Builds a column-to-value map from the posted form and inserts it as one new employee row.
    ''' </summary>
    <HttpPost>
    Function AdicionarRegisto(formValues As FormCollection) As ActionResult
        Dim modelInstance = New Dictionary(Of String, Object)()
        For Each key As String In formValues.AllKeys
            ' Only keys that start with Funcionario.prefixo and a dot are kept, so other posted
            ' fields such as the anti-forgery token are skipped.
            If key.StartsWith(Funcionario.prefixo & ".") Then
                ' Strips the prefix and the dot, so a key made of the prefix, a dot and
                ' stringNomeCompleto becomes the column name stringNomeCompleto.
                Dim columnName As String = key.Substring((Funcionario.prefixo & ".").Length)
                ' Values stay strings. If a key is posted twice, FormCollection returns both
                ' values joined by a comma.
                Dim value As String = formValues(key)
                modelInstance(columnName) = value
            End If
        Next

        SQLQueryRepository.addRow("tbl_Funcionarios", modelInstance)
        Return RedirectToAction("Index")
    End Function

    ''' <summary>
    ''' Returns whatever IsUsernameExists returns, as a bare JSON boolean. AllowGet lets client-side
    ''' validation call it with a GET.
    ''' </summary>
    Function CheckUsername(username As String) As JsonResult
        ' Check if the username exists in the database
        Dim isValid As Boolean = SQLQueryRepository.IsUsernameExists(username)
        Return Json(isValid, JsonRequestBehavior.AllowGet)
    End Function

    ''' <summary>
    ''' The id is a group id here: it filters tbl_ArtigosPorGrupo.intIdGrupo.
    ''' </summary>
    Function ArtigosUser(id As Integer) As ActionResult
        Dim tableName As String = "tbl_Artigos"
        Dim customQuery As String = "WHERE bitEliminado = 0"
        ' Holds all articles not flagged as deleted, for the view's article picker.
        Dim artigoList = GenericRepository.GetModelsFromTable(Of Artigo)(tableName, customQuery)

        ' Joins each active group rule to its article name, newest rule first by intId.
        Dim query As String = "SELECT dbo.tbl_ArtigosPorGrupo.intId, dbo.tbl_ArtigosPorGrupo.intIdGrupo, dbo.tbl_ArtigosPorGrupo.intIdArtigo, dbo.tbl_Artigos.stringNome, dbo.tbl_ArtigosPorGrupo.intQtd, dbo.tbl_ArtigosPorGrupo.intQtdMaxDia, dbo.tbl_ArtigosPorGrupo.bitEliminado, dbo.tbl_ArtigosPorGrupo.intPeriodoMeses, dbo.tbl_ArtigosPorGrupo.intNumeroInicioMes, dbo.tbl_ArtigosPorGrupo.bitIsMensal

FROM  dbo.tbl_Artigos INNER JOIN
         dbo.tbl_ArtigosPorGrupo ON dbo.tbl_Artigos.intId = dbo.tbl_ArtigosPorGrupo.intIdArtigo WHERE dbo.tbl_ArtigosPorGrupo.bitEliminado=0 and dbo.tbl_ArtigosPorGrupo.intIdGrupo = " & id & " ORDER BY dbo.tbl_ArtigosPorGrupo.intId desc"

        Dim queryResult = SQLQueryRepository.getCustomDataFromSQL(query)

        ' The view receives a Tuple: Item1 is the article list and Item2 is the raw query result.
        Dim ListaDados = New Tuple(Of List(Of Artigo), Object)(artigoList, queryResult)


        Return View(ListaDados)
    End Function

    ''' <summary>
    ''' The validade argument is written to intQtdMaxDia. isMensal, isJustificacao and isDevolver
    ''' are inserted into bit columns exactly as passed.
    ''' </summary>
    Function AdicionarArtigosUser(idArtigo As Integer, idUser As Integer, qtd As Integer, validade As Integer, periodoMeses As Integer, numeroInicioMes As Integer, isMensal As Integer, isJustificacao As Integer, isDevolver As Integer) As JsonResult

        Try
            Dim SQL As String = "INSERT INTO tbl_ArtigosPorGrupo
           ([intIdGrupo]
           ,[intIdArtigo]
           ,[intQtd]
           ,[intQtdMaxDia]
           ,[bitEliminado]
            ,[intPeriodoMeses]
            ,[intNumeroInicioMes]
            ,[bitIsMensal]
            ,[bitRequerJustificacao]
            ,[bitRequerDevolucao])
     VALUES
           (" & idUser & ",
                " & idArtigo & ",
                " & qtd & ",
                " & validade & ",
                0, " & periodoMeses & ", " & numeroInicioMes & ", " & isMensal & ", " & isJustificacao & ", " & isDevolver & "
)
"

            ' Needs the intId of the new rule row, because the validity row below links to it
            ' through intIdLinhaArtigoPorGrupo. The two inserts must therefore run in this order.
            Dim ultimoIntId As Integer = SQLQueryRepository.addRowCustomAndReturnID(SQL)

            ' The start year is the server's current year. For example, numeroInicioMes 3 sent
            ' during 2025 stores month 3 and year 2025.
            Dim SQLV As String = "INSERT INTO tbl_ArtigosPorGrupoValidade ([intIdArtigo], [intIdLinhaArtigoPorGrupo], [bitEliminado], [intNumeroMesInicio], [intNumeroAnoInicio]) VALUES (
                    " & idArtigo & ", " & ultimoIntId & ", 0, " & numeroInicioMes & ", " & Date.Now.Year & ")"

            SQLQueryRepository.addRowCustom(SQLV)

            ' Re-reads the group's active rules so the client can redraw its table. The columns
            ' match ArtigosUser plus the justification and return flags.
            Dim Dados As Object = SQLQueryRepository.getCustomDataFromSQL("SELECT dbo.tbl_ArtigosPorGrupo.intId, dbo.tbl_ArtigosPorGrupo.intIdGrupo, dbo.tbl_ArtigosPorGrupo.intIdArtigo, dbo.tbl_Artigos.stringNome, dbo.tbl_ArtigosPorGrupo.intQtd, dbo.tbl_ArtigosPorGrupo.intQtdMaxDia, dbo.tbl_ArtigosPorGrupo.bitEliminado, dbo.tbl_ArtigosPorGrupo.intPeriodoMeses, dbo.tbl_ArtigosPorGrupo.intNumeroInicioMes, dbo.tbl_ArtigosPorGrupo.bitIsMensal, dbo.tbl_ArtigosPorGrupo.bitRequerJustificacao, dbo.tbl_ArtigosPorGrupo.bitRequerDevolucao

FROM  dbo.tbl_Artigos INNER JOIN
         dbo.tbl_ArtigosPorGrupo ON dbo.tbl_Artigos.intId = dbo.tbl_ArtigosPorGrupo.intIdArtigo WHERE dbo.tbl_ArtigosPorGrupo.bitEliminado=0 and dbo.tbl_ArtigosPorGrupo.intIdGrupo = " & idUser & " ORDER BY dbo.tbl_ArtigosPorGrupo.intId desc")
            ' Return a success response
            Return Json(New With {.Message = "Data received successfully.", .UpdatedData = Dados})
        Catch ex As Exception
            ' The exception message only goes to the console. The client gets a generic message.
            Console.WriteLine("Error in UpdateMaquinasSelecao: " & ex.Message)
            ' Sets the status to 500 before building the JSON, so client code sees a failure even
            ' though the body is JSON.
            Response.StatusCode = 500 ' Set response status code to indicate error
            Return Json(New With {.ErrorMessage = "An error occurred while processing the request. Please try again later."}) ' Return error message
        End Try

    End Function

    ''' <summary>
    ''' Edits an existing rule row, identified by idLinha. idUser is used only to reload that
    ''' group's list afterwards.
    ''' </summary>
    Function UpdateArtigosUser(idArtigo As Integer, idUser As Integer, qtd As Integer, validade As Integer, idLinha As Integer, periodoMeses As Integer, numeroInicioMes As Integer, isMensal As Integer, isJustificacao As Integer, isDevolver As Integer) As JsonResult

        Try

            ' addRowCustom is used to execute an UPDATE statement.
            SQLQueryRepository.addRowCustom("UPDATE tbl_ArtigosPorGrupo
   SET 
      [intIdArtigo] = " & idArtigo & "
      ,[intQtd] = " & qtd & "
      ,[intQtdMaxDia] = " & validade & "
      ,[intPeriodoMeses] = " & periodoMeses & "
       ,[intNumeroInicioMes] = " & numeroInicioMes & "
       ,[bitIsMensal] = " & isMensal & "
        ,[bitRequerJustificacao] = " & isJustificacao & "
        ,[bitRequerDevolucao] = " & isDevolver & "
 WHERE intId = " & idLinha & "")


            ' Only non-deleted validity rows of this rule are touched. Their start year becomes
            ' the current year and the control month and year are cleared to NULL.
            SQLQueryRepository.addRowCustom("UPDATE tbl_ArtigosPorGrupoValidade
        SET 
            [intIdArtigo] = " & idArtigo & "
            ,[intNumeroMesInicio] = " & numeroInicioMes & "
            ,[intNumeroAnoInicio] = " & Date.Now.Year & "
            ,[intNumeroMesControlo] = NULL, [intNumeroAnoControlo] = NULL WHERE bitEliminado = 0 and intIdLinhaArtigoPorGrupo = " & idLinha & "")


            ' Returns the same refreshed column set as AdicionarArtigosUser.
            Dim Dados As Object = SQLQueryRepository.getCustomDataFromSQL("SELECT dbo.tbl_ArtigosPorGrupo.intId, dbo.tbl_ArtigosPorGrupo.intIdGrupo, dbo.tbl_ArtigosPorGrupo.intIdArtigo, dbo.tbl_Artigos.stringNome, dbo.tbl_ArtigosPorGrupo.intQtd, dbo.tbl_ArtigosPorGrupo.intQtdMaxDia, dbo.tbl_ArtigosPorGrupo.bitEliminado, dbo.tbl_ArtigosPorGrupo.intPeriodoMeses, dbo.tbl_ArtigosPorGrupo.intNumeroInicioMes, dbo.tbl_ArtigosPorGrupo.bitIsMensal, dbo.tbl_ArtigosPorGrupo.bitRequerJustificacao, dbo.tbl_ArtigosPorGrupo.bitRequerDevolucao

FROM  dbo.tbl_Artigos INNER JOIN
         dbo.tbl_ArtigosPorGrupo ON dbo.tbl_Artigos.intId = dbo.tbl_ArtigosPorGrupo.intIdArtigo WHERE dbo.tbl_ArtigosPorGrupo.bitEliminado=0 and dbo.tbl_ArtigosPorGrupo.intIdGrupo = " & idUser & " ORDER BY dbo.tbl_ArtigosPorGrupo.intId desc")
            ' Return a success response
            Return Json(New With {.Message = "Data received successfully.", .UpdatedData = Dados})
        Catch ex As Exception
            Console.WriteLine("Error in UpdateMaquinasSelecao: " & ex.Message)
            Response.StatusCode = 500 ' Set response status code to indicate error
            Return Json(New With {.ErrorMessage = "An error occurred while processing the request. Please try again later."}) ' Return error message
        End Try

    End Function

    ''' <summary>
    ''' Requires POST and an anti-forgery token, so script callers must send the token with the
    ''' request.
    ''' </summary>
    <HttpPost, ValidateAntiForgeryToken>
    Function DeleteArtigosUser(id As Integer, idUser As Integer) As JsonResult
        Try
            ' The rule row is removed first, then its validity rows, which are matched by
            ' intIdLinhaArtigoPorGrupo rather than by intId.
            SQLQueryRepository.deleteRow("tbl_ArtigosPorGrupo", "intId", id)
            SQLQueryRepository.deleteRow("tbl_ArtigosPorGrupoValidade", "intIdLinhaArtigoPorGrupo", id)

            ' This refresh query omits bitRequerJustificacao and bitRequerDevolucao, which the add
            ' and update actions do return.
            Dim Dados As Object = SQLQueryRepository.getCustomDataFromSQL("SELECT dbo.tbl_ArtigosPorGrupo.intId, dbo.tbl_ArtigosPorGrupo.intIdGrupo, dbo.tbl_ArtigosPorGrupo.intIdArtigo, dbo.tbl_Artigos.stringNome, dbo.tbl_ArtigosPorGrupo.intQtd, dbo.tbl_ArtigosPorGrupo.intQtdMaxDia, dbo.tbl_ArtigosPorGrupo.bitEliminado, dbo.tbl_ArtigosPorGrupo.intPeriodoMeses, dbo.tbl_ArtigosPorGrupo.intNumeroInicioMes, dbo.tbl_ArtigosPorGrupo.bitIsMensal

FROM  dbo.tbl_Artigos INNER JOIN
         dbo.tbl_ArtigosPorGrupo ON dbo.tbl_Artigos.intId = dbo.tbl_ArtigosPorGrupo.intIdArtigo WHERE dbo.tbl_ArtigosPorGrupo.bitEliminado=0 and dbo.tbl_ArtigosPorGrupo.intIdGrupo = " & idUser & " ORDER BY dbo.tbl_ArtigosPorGrupo.intId desc")
            ' Return a success response
            Return Json(New With {.Message = "Data received successfully.", .UpdatedData = Dados})
        Catch ex As Exception
            ' Same error handling as the other JSON actions: the message is logged to the console,
            ' the status is set to 500 and a generic message is returned.
            Console.WriteLine("Error in UpdateMaquinasSelecao: " & ex.Message)
            Response.StatusCode = 500 ' Set response status code to indicate error
            Return Json(New With {.ErrorMessage = "An error occurred while processing the request. Please try again later."}) ' Return error message
        End Try
    End Function

End Class
End Namespace
