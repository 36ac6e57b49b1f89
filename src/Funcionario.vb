''' <summary>
''' Models an employee record as a set of per-field metadata holders rather than plain values. Each
''' property is a Detalhes object that carries the field's current Value together with flags. These
''' flags decide whether the field shows in the backoffice table, can be edited, appears when
''' adding, is required, or is filled from a lookup combobox. The shared prefixo and nomeShow
''' strings apply to the class as a whole. Because the initializers run per instance, every
''' Funcionario gets its own Detalhes objects, so setting one record's Value leaves other records
''' untouched.
''' </summary>
Public Class Funcionario
    ''' <summary>
    ''' Shared, so every instance sees the same string and changing it affects all records at once.
    ''' </summary>
    Public Shared prefixo As String = "Funcionarios"
    Public Shared nomeShow As String = "Funcionários"

    ''' <summary>
    ''' IsRequired is not set here, so it keeps the Detalhes default of True even though the field
    ''' is excluded from adding and editing.
    ''' </summary>
    Public Property intId As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID", .IsAdicionar = False}

    ''' <summary>
    ''' No Value is given, so it starts as Nothing, and IsRequired stays at its default True.
    ''' </summary>
    Public Property intNumeroInterno As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Número Interno"}
    Public Property stringNomeCompleto As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Nome Completo", .Value = ""}
    ''' <summary>
    ''' Hidden from the table, not editable and left out when adding, so nothing in this metadata
    ''' lets the PIN be entered through the generic form.
    ''' </summary>
    Public Property intPin As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "PIN", .IsAdicionar = False, .IsRequired = False}
    ''' <summary>
    ''' Lookup field: ComboTable and ComboRowShow name the table and the column whose text is shown.
    ''' ComboValue starts as an empty DetalhesCombo, with Id 0 and Value Nothing, until it is
    ''' filled.
    ''' </summary>
    Public Property intIdGrupo As New Detalhes With {.VisivelTabelaBackoffice = True, .IsAdicionar = True, .IsEditavel = True, .ShowName = "Departamento", .IsCombobox = True, .ComboTable = "tbl_GruposFuncionarios", .ComboRowShow = "stringNome", .ComboValue = New DetalhesCombo()}
    ''' <summary>
    ''' Each weekday flag starts False and is optional, so a new employee has no access day set
    ''' until one is ticked.
    ''' </summary>
    Public Property bitDiasAcessoSegundaFeira As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Segunda-Feira", .Value = False, .IsRequired = False}
    Public Property bitDiasAcessoTercaFeira As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Terça-Feira", .Value = False, .IsRequired = False}
    Public Property bitDiasAcessoQuartaFeira As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Quarta-Feira", .Value = False, .IsRequired = False}
    Public Property bitDiasAcessoQuintaFeira As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Quinta-Feira", .Value = False, .IsRequired = False}
    Public Property bitDiasAcessoSextaFeira As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Sexta-Feira", .Value = False, .IsRequired = False}
    Public Property bitDiasAcessoSabado As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Sábado", .Value = False, .IsRequired = False}
    Public Property bitDiasAcessoDomingo As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Domingo", .Value = False, .IsRequired = False}
    Public Property bitAtivo As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Ativo", .Value = False, .IsRequired = False}
    Public Property stringUsername As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Username - Backoffice", .Value = "", .IsRequired = False}
    ''' <summary>
    ''' Hidden and not editable, unlike stringUsername, so the generic table and edit flags never
    ''' expose it.
    ''' </summary>
    Public Property stringPassword As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Password - Backoffice", .Value = "", .IsRequired = False}
    Public Property stringCodigoCartao As New Detalhes With {.VisivelTabelaBackoffice = True, .IsEditavel = True, .ShowName = "Código Cartão", .Value = "", .IsRequired = False}
    Public Property bitIsLoggedIn As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Is Logged In", .Value = False, .IsRequired = False, .IsAdicionar = False}
    ''' <summary>
    ''' The only login-state flag whose Value starts True, so new records begin flagged for a
    ''' password reset.
    ''' </summary>
    Public Property bitPasswordReset As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Password Reset", .Value = True, .IsRequired = False, .IsAdicionar = False}
    Public Property intIdMaquinaLoggedIn As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "ID Maquina LOGIN", .Value = 0, .IsRequired = False, .IsAdicionar = False}
    Public Property dtmUserLoggedIn As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Data User Login", .IsRequired = False, .IsAdicionar = False}
    'Empresa
    Public Property intIdEmpresa As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = True, .ShowName = "Empresa", .IsRequired = True, .IsAdicionar = True, .IsCombobox = True, .ComboTable = "tbl_Empresas", .ComboRowShow = "stringNomeEmpresa", .ComboValue = New DetalhesCombo()}

    ''' <summary>
    ''' Starts False and is hidden, not editable and not added, so it is only changed outside this
    ''' metadata.
    ''' </summary>
    Public Property bitEliminado As New Detalhes With {.VisivelTabelaBackoffice = False, .IsEditavel = False, .ShowName = "Eliminado", .Value = False, .IsAdicionar = False}



    ''' <summary>
    ''' Defaults: VisivelTabelaBackoffice False, IsEditavel True, IsAdicionar True, IsRequired True,
    ''' and IsImagem and IsCombobox False; any property initializer that omits a flag gets these
    ''' values.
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
        ''' <summary>
        ''' Stays Nothing unless the initializer assigns a New DetalhesCombo, as only the combobox
        ''' fields here do.
        ''' </summary>
        Public Property ComboValue As DetalhesCombo
    End Class

    ''' <summary>
    ''' Holds a selected lookup entry, pairing an integer Id with its displayed Value.
    ''' </summary>
    Public Class DetalhesCombo
        Public Property Id As Integer
        Public Property Value As Object
    End Class

End Class
