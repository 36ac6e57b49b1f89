Imports System.ComponentModel.DataAnnotations
Imports BackofficeValdevioVending.Repositories

Public Class Tamanho
    ''' <summary>
    ''' Shared fields keep one value for the whole type, not one per instance.
    ''' </summary>
    Public Shared prefixo As String = "Tamanhos"
    Public Shared nomeShow As String = "Tamanhos"


    Public Property intId As Detalhes
    Public Property strTamanho As Detalhes
    Public Property bitEliminado As Detalhes

    ''' <summary>
    ''' Creates a Detalhes for each field: intId and bitEliminado are hidden, locked, left out of
    ''' adding and optional, while strTamanho is shown, editable, added and required.
    ''' </summary>
    Public Sub New()
        Me.intId = New Detalhes()
        intId.VisivelTabelaBackoffice = False
        intId.IsEditavel = False
        intId.ShowName = "ID"
        intId.IsAdicionar = False
        intId.IsRequired = False

        Me.strTamanho = New Detalhes()
        strTamanho.VisivelTabelaBackoffice = True
        strTamanho.IsEditavel = True
        strTamanho.ShowName = "Tamanho"
        strTamanho.IsAdicionar = True
        strTamanho.IsRequired = True

        Me.bitEliminado = New Detalhes()
        bitEliminado.VisivelTabelaBackoffice = False
        bitEliminado.IsEditavel = False
        bitEliminado.ShowName = "Eliminado"
        bitEliminado.IsAdicionar = False
        bitEliminado.IsRequired = False

        ' Only bitEliminado starts with a Value, False; intId and strTamanho keep Nothing until
        ' assigned.
        bitEliminado.Value = False


    End Sub


    ''' <summary>
    ''' Pairs a field's Value with its flags; IsEditavel, IsAdicionar and IsRequired default to
    ''' True, and the other Booleans default to False.
    ''' </summary>
    Public Class Detalhes
        Public Property Value As Object
        Public Property VisivelTabelaBackoffice As Boolean
        Public Property IsEditavel As Boolean = True
        Public Property ShowName As String
        Public Property IsAdicionar As Boolean = True
        Public Property IsRequired As Boolean = True
        Public Property IsCombobox As Boolean = False
        Public Property IsImagem As Boolean = False

        ''' <summary>
        ''' The combo members are not set by the constructor above, so they stay Nothing.
        ''' </summary>
        Public Property ComboTable As String
        Public Property ComboRowShow As String
        Public Property ComboValue As DetalhesCombo
    End Class

    Public Class DetalhesCombo
        Public Property Id As Integer
        Public Property Value As Object
    End Class

End Class
