-- A small seed for a new stand-in database: departments, companies, item types and articles, which no
-- screen creates, and one employee to sign in with (admin / 1234).
INSERT INTO dbo.tbl_GruposFuncionarios (stringNome, bitBackOffice, bitFrontOffice) VALUES ('Administração', 1, 1);
INSERT INTO dbo.tbl_GruposFuncionarios (stringNome, bitBackOffice, bitFrontOffice) VALUES ('Produção', 0, 1);
INSERT INTO dbo.tbl_GruposFuncionarios (stringNome, bitBackOffice, bitFrontOffice) VALUES ('Manutenção', 0, 1);
INSERT INTO dbo.tbl_Empresas (stringNomeEmpresa) VALUES ('Empresa Principal');
INSERT INTO dbo.tbl_Empresas (stringNomeEmpresa) VALUES ('Subcontratada');
INSERT INTO dbo.tbl_TiposArtigo (stringNome) VALUES ('Luvas');
INSERT INTO dbo.tbl_TiposArtigo (stringNome) VALUES ('Calçado');
INSERT INTO dbo.tbl_TiposArtigo (stringNome) VALUES ('Proteção Ocular');
INSERT INTO dbo.tbl_Artigos (stringNome, stringDescricao, intIdTipoArtigo) VALUES ('Luvas de nitrilo', 'Caixa de 100', 1);
INSERT INTO dbo.tbl_Artigos (stringNome, stringDescricao, intIdTipoArtigo) VALUES ('Botas de segurança', 'Biqueira de aço', 2);
INSERT INTO dbo.tbl_Artigos (stringNome, stringDescricao, intIdTipoArtigo) VALUES ('Óculos de proteção', 'Lente incolor', 3);
INSERT INTO dbo.tbl_Funcionarios (intNumeroInterno, stringNomeCompleto, intIdGrupo, bitAtivo, stringUsername, stringPassword, intIdEmpresa) VALUES (1, 'Administrador', 1, 1, 'admin', '1234', 1);
