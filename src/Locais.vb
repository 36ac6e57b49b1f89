''' <summary>
''' Uses the same id, name and deletion-flag layout as Justificacao, but with its own nested
''' Detalhes type. Instances of one class therefore cannot be assigned to the other's properties.
''' </summary>
Public Class Locais

    Public Property intId As Detalhes

    Public Property stringNome As Detalhes

    Public Property bitEliminado As Detalhes

    Public Shared prefixo As String = "Locais"
    Public Shared nomeShow As String = "Locais"

    Public Sub New()
        intId = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False, .IsRequired = False}
        stringNome = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Nome", .IsAdicionar = True, .IsRequired = True}
        ' No Value is set here, so bitEliminado.Value stays Nothing until something assigns it.
        bitEliminado = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .IsAdicionar = False, .IsRequired = False}

    End Sub

    ''' <summary>
    ''' Any flag not set in a With block keeps these defaults: editable, add and required are True,
    ''' while combo and image are False.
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


        Public Property ComboTable As String
        Public Property ComboRowShow As String
        Public Property ComboValue As DetalhesCombo
    End Class


    Public Class DetalhesCombo
        Public Property Id As Integer
        Public Property Value As Object
    End Class


End Class
