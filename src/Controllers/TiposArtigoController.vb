Imports System.Web
Imports System.Web.Mvc
Imports BackofficeValdevioVending.Repositories

Namespace Controllers
Public Class TiposArtigoController
    Inherits Controller

    ' GET: TiposArtigo
    Function Index() As ActionResult
        Dim tabela As String = "tbl_TiposArtigo" 'here you decide what table
        Dim where As String = "WHERE bitEliminado = 0"
        Dim AllRows As List(Of TiposArtigo) = GenericRepository.GetModelsFromTable(Of TiposArtigo)(tabela, where)
        Return View(AllRows)
    End Function

    ' GET: TiposArtigo/Edit/5
    Function Edit(id As Integer) As ActionResult
        Dim item As TiposArtigo = GenericRepository.GetModelsFromTable(Of TiposArtigo)("tbl_TiposArtigo", "WHERE intId = " & id).FirstOrDefault
        If item IsNot Nothing Then
            Return View(item)
        Else
            Return View("Error")
        End If
    End Function

    ' GET: TiposArtigo/Add
    Function Add() As ActionResult
        Dim model = New TiposArtigo()

        Return View(model)
    End Function

    <HttpPost, ValidateAntiForgeryToken>
    Function Delete(length As Integer, id As Integer) As ActionResult
        SQLQueryRepository.deleteRow("tbl_TiposArtigo", "intId", id)
        Return RedirectToAction("Index")
    End Function

    ' POST: TiposArtigo/Update
    <HttpPost>
    Function Update(ByVal formValues As FormCollection, ByVal imageFile As HttpPostedFileBase) As ActionResult

        ' To update an existing item
        If GenericRepository.UpdateRow(Of TiposArtigo)(formValues, "tbl_TiposArtigo") Then
            Return RedirectToAction("Index")
        Else
            Return View("Error")
        End If
    End Function

    ' POST: TiposArtigo/AdicionarRegisto
    <HttpPost>
    Function AdicionarRegisto(ByVal formValues As FormCollection, ByVal imageFile As HttpPostedFileBase) As ActionResult
        ' Convert form data to a Dictionary, but only for fields that belong to TiposArtigo (based on the prefix)
        Dim Values As New Dictionary(Of String, Object)
        For Each key As String In formValues.AllKeys
            If key.StartsWith(TiposArtigo.prefixo & ".") Then
                Dim columnName As String = key.Substring((TiposArtigo.prefixo & ".").Length)
                Dim value As String = formValues(key)
                Values(columnName) = value
            End If
        Next

        ' If an image was uploaded, save it and store the filename in the dictionary
        If imageFile IsNot Nothing AndAlso imageFile.ContentLength > 0 Then
            Dim fileName As String = SQLQueryRepository.SaveImage(imageFile)
            Values("stringCaminhoImagem") = fileName
        End If

        ' Save the data to the database
        SQLQueryRepository.addRow("tbl_TiposArtigo", Values)
        Return RedirectToAction("Index")
    End Function
End Class
End Namespace
