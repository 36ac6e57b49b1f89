''' <summary>
''' Describes a company record as Detalhes objects, one per column, each pairing a Value with
''' display flags. Only stringNomeEmpresa is shown in the backoffice table, editable, offered when
''' adding and required; intId and bitEliminado stay hidden.
''' </summary>
Public Class Empresa
    Public Property intId As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False, .IsRequired = False}
    Public Property stringNomeEmpresa As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Empresa", .IsAdicionar = True, .IsRequired = True}
    ''' <summary>
    ''' Value starts as False, and every flag is set explicitly rather than left to the True
    ''' defaults.
    ''' </summary>
    Public Property bitEliminado As Detalhes = New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .IsAdicionar = False, .IsRequired = False, .Value = False}

    Public Shared prefixo As String = "Empresas"
    Public Shared nomeShow As String = "Empresas"

    ''' <summary>
    ''' Separate from ArtigosMaquinasView.Detalhes, though members and defaults match: IsEditavel,
    ''' IsAdicionar and IsRequired start True.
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
