Imports System.Reflection
Imports System.Web.Mvc
Imports System.Web.UI.WebControls

Namespace Repositories
Public Class GenericRepository
    ' Método genérico para recuperar dados de uma tabela e popular o modelo
    Public Shared Function GetModelsFromTable(Of TModel)(tableName As String, condition As String) As List(Of TModel)
        Dim modelType As Type = GetType(TModel)
        Dim modelsList As New List(Of TModel)()
        Dim response = SQLQueryRepository.getAllDataFromTable(tableName, condition)

        ' Iterar sobre os registros retornados do getAllDataFromTable
        For Each record As Object() In response

            ' Cria uma nova instância do modelo genérico
            Dim modelInstance As TModel = CType(Activator.CreateInstance(modelType), TModel)

            ' Obtém as propriedades do modelo
            Dim properties As PropertyInfo() = modelType.GetProperties()

            ' Percorre as propriedades do modelo e atribui o valor da coluna correspondente
            For columnIndex As Integer = 0 To properties.Length - 1

                Dim modelProperty As PropertyInfo = properties(columnIndex)

                ' Verifica se o índice de coluna é válido
                If columnIndex < record.Length Then
                    Dim columnValue As Object = record(columnIndex)

                    ' Verifica se a propriedade é do tipo "Detalhes" e, se for, atribui corretamente
                    If modelProperty.PropertyType.FullName.StartsWith("BackofficeValdevioVending.") AndAlso modelProperty.PropertyType.Name = "Detalhes" Then
                        ' Obtém a instância de Detalhes e atribui o valor da coluna
                        Dim detalhesProperty As Object = modelProperty.GetValue(modelInstance)

                        Dim detalhesType As Type = detalhesProperty.GetType()
                        ' Atribui o valor à propriedade "Value" de Detalhes
                        detalhesType.GetProperty("Value").SetValue(detalhesProperty, columnValue)

                        Dim isComboboxProperty As PropertyInfo = detalhesType.GetProperty("IsCombobox")
                        If isComboboxProperty IsNot Nothing AndAlso CBool(isComboboxProperty.GetValue(detalhesProperty)) Then
                            Dim comboTableProperty As PropertyInfo = detalhesType.GetProperty("ComboTable")

                            If comboTableProperty IsNot Nothing Then
                                Dim comboTable As String = comboTableProperty.GetValue(detalhesProperty)

                                Dim comboValueProperty As PropertyInfo = detalhesType.GetProperty("ComboValue")
                                If comboValueProperty IsNot Nothing Then
                                    Dim comboValue As Object = comboValueProperty.GetValue(detalhesProperty)
                                    Dim idProperty As PropertyInfo = comboValue.GetType().GetProperty("Id")
                                    Dim valueProperty As PropertyInfo = comboValue.GetType().GetProperty("Value")


                                    Dim comboId As Integer
                                    If Integer.TryParse(Convert.ToString(columnValue), comboId) Then
                                        Dim rowTable = SQLQueryRepository.getAllDataFromTable(comboTable, $"WHERE intId = {comboId}")


                                        If rowTable IsNot Nothing AndAlso rowTable.Length > 0 Then
                                            Try
                                                idProperty.SetValue(comboValue, comboId)
                                                valueProperty.SetValue(comboValue, rowTable(0)(1).ToString())
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Para outros tipos de propriedades, atribui o valor diretamente
                        modelProperty.SetValue(modelInstance, columnValue)
                    End If
                End If
            Next

            ' Adiciona o modelo à lista de modelos
            modelsList.Add(modelInstance)
        Next

        Return modelsList
    End Function


    Public Shared Function UpdateRow(Of TModel)(formValues As FormCollection, tableName As String) As Boolean
        ' Acessar o formValues e obter nome e valor de cada campo do formulário

        Dim tablePrefix As String = tableName.Substring(tableName.LastIndexOf("_") + 1)
        Dim key As String = String.Format("{0}.intId", tablePrefix)

        If formValues.AllKeys.Contains(key) Then
            Dim id As Integer = Integer.Parse(formValues(key))

            Dim dictionary As New Dictionary(Of String, Object)()
            For Each formKey As String In formValues.AllKeys
                Dim prefix As String = $"{tablePrefix}." ' Aqui podemos usar o tableName aqui por isso é uma string generica. Podemos usar o tablePrefix se quiseremos que seja mais especifico
                If formKey.StartsWith(prefix) Then
                    Dim columnName = formKey.Substring(prefix.Length)
                    Dim value As String = formValues(formKey)
                    dictionary(columnName) = value
                End If
            Next

            Try
                SQLQueryRepository.updateRow(Of TModel)(tableName, dictionary, "intId", id)
                Return True
            Catch ex As Exception
                Return False
            End Try


        End If

    End Function

    Public Shared Function AddRow(Of TModel)(formValues As FormCollection, tableName As String) As Boolean

        Dim dictionary As New Dictionary(Of String, Object)()

        Dim tablePrefix As String = tableName.Substring(tableName.LastIndexOf("_") + 1)

        For Each formKey As String In formValues.AllKeys
            Dim prefix As String = $"{tablePrefix}." ' Aqui podemos usar o tableName aqui por isso é uma string generica. Podemos usar o tablePrefix se quiseremos que seja mais especifico
            If formKey.StartsWith(prefix) Then
                Dim columnName = formKey.Substring(prefix.Length)
                Dim value As String = formValues(formKey)
                dictionary(columnName) = value
            End If
        Next

        Try
            SQLQueryRepository.addRow(tableName, dictionary)
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function
End Class
End Namespace
