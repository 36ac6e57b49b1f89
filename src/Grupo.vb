''' <summary>
''' Describes a department record in the same per-field metadata style as Funcionario. Each property
''' is a Detalhes holder with its value and its display, edit, add and required flags. The boolean
''' flags say which areas the department may access, and each starts False.
''' </summary>
Public Class Grupo
    ''' <summary>
    ''' Matches the tbl_GruposFuncionarios name that Funcionario.intIdGrupo uses as its ComboTable.
    ''' </summary>
    Public Shared prefixo As String = "GruposFuncionarios"
    Public Shared nomeShow As String = "Departamentos"

    ''' <summary>
    ''' Sets IsRequired False explicitly, unlike Funcionario.intId, which keeps the default True.
    ''' </summary>
    Public Property intId As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False, .IsRequired = False}
    ''' <summary>
    ''' The only field left required by default, and its Value starts as Nothing.
    ''' </summary>
    Public Property stringNome As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Nome", .IsAdicionar = True}

    ''' <summary>
    ''' Optional and starting False, so a new department has no access until this flag is set.
    ''' </summary>
    Public Property bitBackOffice As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Acede Backoffice", .IsAdicionar = True, .IsRequired = False, .Value = False}
    Public Property bitFrontOffice As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Acede Frontoffice", .IsAdicionar = True, .IsRequired = False, .Value = False}

    Public Property bitEliminado As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .IsAdicionar = False, .IsRequired = False, .Value = False}

    Public Property bitFrontOfficeGestao As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Acede Gestao Maquina", .IsAdicionar = True, .IsRequired = False, .Value = False}

    ''' <summary>
    ''' A separate nested type from Funcionario.Detalhes despite having identical members, so
    ''' instances of one cannot be assigned to the other.
    ''' </summary>
    Public Class Detalhes
        Public Property Value As Object
        Public Property VisivelTabelaBackoffice As Boolean
        Public Property IsEditavel As Boolean = True
        Public Property ShowName As String
        Public Property IsAdicionar As Boolean = True
        Public Property IsRequired As Boolean = True
        Public Property IsImagem As Boolean = False
        Public Property IsCombobox As Boolean = False
        Public Property ComboTable As String
        Public Property ComboRowShow As String
        Public Property ComboValue As DetalhesCombo
    End Class

    Public Class DetalhesCombo
        Public Property Id As Integer
        Public Property Value As Object
    End Class

End Class
