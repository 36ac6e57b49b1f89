''' <summary>
''' Describes a record with an id, a name and a deletion flag. Each field is wrapped in a Detalhes
''' object that pairs its value with display and form flags. The constructor sets those flags, so a
''' new instance already describes its fields.
''' </summary>
Public Class Justificacao
    Public Property intId As Detalhes

    Public Property stringNome As Detalhes

    Public Property bitEliminado As Detalhes
    Public Shared prefixo As String = "Justificacoes"
    Public Shared nomeShow As String = "Justificações"
    Public Sub New()
        ' Only stringNome is visible, editable, offered on add and required. The id and deletion
        ' flag are hidden and locked.
        intId = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False, .IsRequired = False}
        stringNome = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Nome", .IsAdicionar = True, .IsRequired = True}
        ' Value starts as False, so a new record reads as not deleted rather than Nothing.
        bitEliminado = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .IsAdicionar = False, .IsRequired = False, .Value = False}

    End Sub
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
