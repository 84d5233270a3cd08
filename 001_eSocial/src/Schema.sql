-- Tables and columns of the payroll database (an Access/Jet file) that the program and Welralix.DAL use,
-- in the SQLite dialect of the Jet stand-in (stubs/JetSqlite). Jet types: TINYINT Byte, SMALLINT Integer,
-- INT Long, INTEGER PRIMARY KEY AUTOINCREMENT AutoNumber, REAL Single, DOUBLE Double, CURRENCY Currency,
-- DATETIME Date/Time, BIT Yes/No, TEXT Text/Memo. Make a file with: sqlite3 esocial.mdb < Schema.sql

-- eSocial messaging
CREATE TABLE EsocialMsgLotes (Id INTEGER PRIMARY KEY AUTOINCREMENT, Ambiente TINYINT, EmpregadorTipoInsc TINYINT,
  EmpregadorNrInsc TEXT NOT NULL DEFAULT '', TransmissorTipoInsc TINYINT, TransmissorNrInsc TEXT NOT NULL DEFAULT '',
  ProtocoloEnvio TEXT NOT NULL DEFAULT '', DataHoraRecepcao DATETIME, Status TINYINT);
CREATE TABLE EsocialMsgEventos (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdEsocialMsgLote INT, Ambiente TINYINT,
  IdEvento TEXT NOT NULL DEFAULT '', CodEmpresa SMALLINT, TipoEvento SMALLINT, Competencia TEXT, IndPeriodoApuracao TINYINT,
  SubTabelaWelralix TINYINT, IdRegistroWelralix INT, DescrRegistroWelralix TEXT NOT NULL DEFAULT '',
  DataHoraProcessamento DATETIME, NrRecibo TEXT);
CREATE TABLE EsocialMsgEventosOcorrencias (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdEsocialMsgEvento INT, Tipo TINYINT,
  Codigo SMALLINT, Descricao TEXT, Localizacao TEXT);
CREATE TABLE EsocialMsgEventoRetorno (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdEsocialMsgEvento INT, CodDepto INT,
  FuncionarioID INT, DtCompetencia DATETIME, TipoEvento SMALLINT, TipoValor INT, Valor CURRENCY, ValorDesconto CURRENCY);

-- Control, monitor and security (a module is on when its monitor table has a row with its Versao)
CREATE TABLE Monitor (Versao TEXT, SenhaGer TEXT, SenhaOper TEXT, DataDia DATETIME, DataCorrente DATETIME, TipoBd INT,
  TipoCalculoFeito TEXT, DedDepTab1 CURRENCY, DedDepTab2 CURRENCY);
INSERT INTO Monitor (Versao, SenhaGer, SenhaOper, DataCorrente, TipoBd) VALUES ('1139', '', '', '2024-03-01 00:00:00', 0);
CREATE TABLE PontoMonitor (Versao TEXT);
CREATE TABLE BHMonitor (Versao TEXT);
CREATE TABLE PPPMonitor (Versao TEXT);
CREATE TABLE BenMonitor (Versao TEXT);
CREATE TABLE TrMonitor (Versao TEXT);
CREATE TABLE TomMonitor (Versao TEXT);
CREATE TABLE MonitorCodigos (CodFerias SMALLINT, CodFeriasTerco SMALLINT, CodAbonoPec SMALLINT, CodIRRFFer SMALLINT,
  CodINSSFer SMALLINT, CodSaldoSal SMALLINT, CodIRRFAdiant SMALLINT, CodIRRF13 SMALLINT, CodIRRFPrevPriv SMALLINT,
  CodIRPL SMALLINT, CodFGTSResc SMALLINT, CodFGTSAnt SMALLINT, CodFGTS13Sal SMALLINT, CodFGTS40Resc SMALLINT,
  Cod13Prop SMALLINT, CodPensaoCom SMALLINT, CodPensao2 SMALLINT, CodPensao3 SMALLINT, CodPensao4 SMALLINT,
  CodPensao5 SMALLINT, CodPensaoFerias SMALLINT, CodPensao13Salario SMALLINT, CodPensaoSem SMALLINT,
  CodProLab1 SMALLINT, CodProLab2 SMALLINT);
INSERT INTO MonitorCodigos DEFAULT VALUES;
CREATE TABLE Usuarios (UsuarioID INTEGER PRIMARY KEY AUTOINCREMENT, NomeUsuario TEXT, SenhaUsuario TEXT,
  DtUltimoAcesso DATETIME);
CREATE TABLE UsuariosPermissoes (UsuarioPermissaoID INTEGER PRIMARY KEY AUTOINCREMENT, UsuarioID INT, Sistema TINYINT,
  Secao INT, Permissoes INT);
CREATE TABLE UsuariosRestricoes (UsuarioRestricaoID INTEGER PRIMARY KEY AUTOINCREMENT, UsuarioID INT, AreaRestricao INT,
  PermitirTodosComExcecao BIT DEFAULT 0);
CREATE TABLE UsuariosRestricoesCodigos (UsuarioRestricaoCodigoID INTEGER PRIMARY KEY AUTOINCREMENT,
  UsuarioRestricaoID INT, CodigoArea INT);

-- Employer and lookup tables; each <t>Historia keeps the compared columns of <t> by DtAlteracao
CREATE TABLE Empresas (Empresa SMALLINT PRIMARY KEY, Nome TEXT, NaoEnviarAoEsocial BIT DEFAULT 0, TpInscEmpr SMALLINT,
  NrInscEmpr TEXT, NatJuridica TEXT, InicioAtividade DATETIME, GrupoEsocial INT, Simples TEXT, Matriz SMALLINT,
  Identificacao TEXT, TipoIdent TINYINT, TpInscEstab TINYINT, NrInscEstab TEXT, TipoLotacaoTrib TEXT,
  ClassificacaoTrib TEXT, TipoDesoneracao TINYINT, TipoCooperativa TINYINT, TipoConstrutora TINYINT,
  TribProdutorRural TINYINT, TipoRegEletronico TINYINT, EntidadeEducativa BIT DEFAULT 0, EmpresaDeTrabTemp BIT DEFAULT 0,
  NrRegEmpresaDeTrabTemp TEXT, IsencaoMinisterioLei TEXT, IsencaoNrCertif TEXT, IsencaoDtEmissaoCertif DATETIME,
  IsencaoDtVencimentoCertif DATETIME, Contato TEXT, CPFContato TEXT, DDD TEXT, Telefone TEXT, Email TEXT, CNAE TEXT,
  IndAcTrab REAL, IndFAP REAL, TipoCaepf TINYINT, TipoControlePonto TINYINT, TipoContrAprendiz TINYINT,
  CodSindicato SMALLINT, SindicatoPatronal SMALLINT, SindicatoValorContrib CURRENCY, EnderecoID INT,
  RegCaixa BIT DEFAULT 0, GRPSpDEPTO BIT DEFAULT 0, DtAlteracao DATETIME, FPAS TEXT, CodTerc TEXT);
CREATE TABLE EmpresasHistoria (Empresa SMALLINT, DtAlteracao DATETIME, TipoIdent TINYINT, Identificacao TEXT, Nome TEXT,
  ClassificacaoTrib TEXT, NatJuridica TEXT, TipoCooperativa TINYINT, TipoConstrutora TINYINT, TipoDesoneracao TINYINT,
  TipoRegEletronico TINYINT, EntidadeEducativa BIT DEFAULT 0, EmpresaDeTrabTemp BIT DEFAULT 0, Contato TEXT,
  CPFContato TEXT, DDD TEXT, Telefone TEXT, Email TEXT, CNAE TEXT, IndAcTrab REAL, IndFAP REAL, TipoCaepf TINYINT,
  TipoControlePonto TINYINT, TipoContrAprendiz TINYINT, TipoLotacaoTrib TEXT, FPAS TEXT, CodTerc TEXT);
CREATE TABLE EmpresaMesCorrente (Empresa SMALLINT PRIMARY KEY, IndSubstPatronal TINYINT, ReceitaSemBeneficio CURRENCY,
  ReceitaComBeneficio CURRENCY, CalcularPIS BIT DEFAULT 0, DtPagtoFolhaAnterior DATETIME, DtPagtoAdiantamento DATETIME,
  DtPagtoPlr DATETIME, DtPagto13Parc2 DATETIME, DtPagtoFolha DATETIME);
CREATE TABLE Departamentos (CodDepto INT PRIMARY KEY, Departamento TEXT, Nome TEXT, NaoEnviarAoEsocial BIT DEFAULT 0,
  Ident TEXT, TipoIdent TINYINT, TipoTomador TINYINT, TipoLotacaoTrib TEXT, CnaePrep TEXT, AliqRat REAL, Fap REAL,
  TipoCaepf TINYINT, TipoControlePonto TINYINT, TipoContrAprendiz TINYINT, NrInscrContratante TEXT, Fpas TEXT,
  CodTercs TEXT, DtAlteracao DATETIME);
CREATE TABLE DepartamentosHistoria (CodDepto INT, DtAlteracao DATETIME, TipoIdent TINYINT, Ident TEXT, CnaePrep TEXT,
  AliqRat REAL, Fap REAL, TipoCaepf TINYINT, TipoControlePonto TINYINT, TipoContrAprendiz TINYINT,
  TipoLotacaoTrib TEXT, Fpas TEXT, CodTercs TEXT);
CREATE TABLE Eventos (Codigo SMALLINT PRIMARY KEY, Nome TEXT, NaoEnviarAoEsocial BIT DEFAULT 0, TipoRubrica TINYINT,
  Tipo TINYINT, Indice REAL, EntraCalc BIT DEFAULT 0, NatRubrica INT, FeriasNatRubrica INT, CodIncidContrPrevid TEXT,
  CodIncidIrrf TEXT, CodIncidFgts TEXT, FeriasCodIncidIrrf TEXT, CodRubrica TEXT, DtAlteracao DATETIME);
CREATE TABLE EventosHistoria (Codigo SMALLINT, DtAlteracao DATETIME, Nome TEXT, TipoRubrica TINYINT, NatRubrica INT,
  CodIncidContrPrevid TEXT, CodIncidIrrf TEXT, CodIncidFgts TEXT, FeriasNatRubrica INT, FeriasCodIncidIrrf TEXT);
CREATE TABLE Cargos (Cargo SMALLINT PRIMARY KEY, Descricao TEXT, CBO TEXT, Inativo BIT DEFAULT 0, DtAlteracao DATETIME);
CREATE TABLE CargosHistoria (Cargo SMALLINT, DtAlteracao DATETIME, Descricao TEXT, CBO TEXT);
CREATE TABLE Horarios (CodHorario INT PRIMARY KEY, DescHorario TEXT, NaoEnviarAoEsocial BIT DEFAULT 0,
  EntradaJornada DATETIME, SaidaJornada DATETIME, HorarioFlexivel BIT DEFAULT 0, TipoJornada TINYINT,
  TipoComposicao TINYINT, DescComposicao TEXT, DtAlteracao DATETIME);
CREATE TABLE HorariosHistoria (CodHorario INT, DtAlteracao DATETIME, EntradaJornada DATETIME, SaidaJornada DATETIME,
  HorarioFlexivel BIT DEFAULT 0, TipoJornada TINYINT, DescComposicao TEXT);
CREATE TABLE HorariosComposicao (CodHorarioPai INT, NrDia TINYINT, CodHorarioDia INT, PRIMARY KEY (CodHorarioPai, NrDia));
CREATE TABLE HorariosIntervalos (CodHorario INT, NrIntervalo TINYINT, Inicio DATETIME, Fim DATETIME, TipoIntervalo TINYINT);
CREATE TABLE Sindicatos (Codigo SMALLINT PRIMARY KEY, Cnpj TEXT, DataBase TINYINT);
CREATE TABLE Enderecos (EnderecoID INT PRIMARY KEY, TipoLogradouro TEXT, Logradouro TEXT, Complemento TEXT, Bairro TEXT,
  CEP TEXT, PosicaoDeterminante TEXT, CodMunicipio TEXT, UF TEXT, DtAlteracao DATETIME);
CREATE TABLE EnderecosHistoria (EnderecoID INT, DtAlteracao DATETIME, TipoLogradouro TEXT, Logradouro TEXT,
  PosicaoDeterminante TEXT, Complemento TEXT, Bairro TEXT, CEP TEXT, CodMunicipio TEXT, UF TEXT);

-- Employees
CREATE TABLE Funcionarios (FuncionarioID INTEGER PRIMARY KEY AUTOINCREMENT, Empresa SMALLINT, Matricula INT,
  MatriculaEsocial TEXT NOT NULL DEFAULT '', Nome TEXT, NomeSocial TEXT, CategTrabalhadorEsocial SMALLINT,
  CategoriaTrabalhador TEXT, NrReciboEsocial TEXT, Atividade TINYINT, TipoSalario TINYINT, CodDepto INT, CodCargo INT,
  Horario INT, Sindicato SMALLINT, CentroCusto INT, Admissao DATETIME, DataRescisao DATETIME, DataPagtoRescisao DATETIME,
  DataRescisaoComplementar DATETIME, DataAvisoPrevio DATETIME, DtReintegracao DATETIME,
  DataAvPrevIndenizProjetado DATETIME, AfastamentoInicio DATETIME, AfastamentoFim DATETIME, Nascimento DATETIME,
  DataOpcao DATETIME, TipoAdmissao TEXT, ContrExp SMALLINT, ProrExp SMALLINT, CodMovimentacao TEXT, CodMotDeslig TEXT,
  CodMotAfast TEXT, InscrINSS TEXT, MultiploVinculoInterno BIT DEFAULT 0, Ocorrencia TEXT,
  IndicadorMultiplosVinculos TINYINT, IndSimplesContribSubst TINYINT, TipoAvisoPrevio TINYINT,
  CumprimentoAvisoPrevio TINYINT, HorasMes INT, HorasSemana DOUBLE, DepIRRF SMALLINT, NrCertidaoObito TEXT,
  Sexo TINYINT, Instrucao TINYINT, EstCivil TINYINT, RegimeJornada TINYINT, TrabalhoParcial TINYINT, Raca TINYINT,
  Nacionalidade TEXT, Vinculo TEXT, CBO2002 TEXT, OpcaoFGTS BIT DEFAULT 0, Sindicalizado BIT DEFAULT 0,
  ContratoDetClauAssec BIT DEFAULT 0, TrabTempHipLegal TINYINT, TrabTempTpInclContr TINYINT, TrabTempJustContr TEXT,
  TrabTempCpfTrabSubst TEXT, PercentualFGTS REAL, DtAlteracao DATETIME);
CREATE TABLE FuncionariosHistoria (FuncionarioID INT, DtAlteracao DATETIME, InscrINSS TEXT, Nome TEXT, NomeSocial TEXT,
  Sexo TINYINT, Raca TINYINT, EstCivil TINYINT, Instrucao TINYINT, Nascimento DATETIME, Nacionalidade TEXT,
  RegimeJornada TINYINT, Vinculo TEXT, Sindicato SMALLINT, CodCargo INT, CategTrabalhadorEsocial SMALLINT,
  TipoSalario TINYINT, CategoriaTrabalhador TEXT, ContrExp SMALLINT, ProrExp SMALLINT, Horario INT, HorasSemana DOUBLE,
  TrabalhoParcial TINYINT, Sindicalizado BIT DEFAULT 0);
CREATE TABLE FuncionarioDocumentos (FuncionarioID INT PRIMARY KEY, CPF TEXT, PIS TEXT, EstrangeiroPaisOrigem TEXT,
  CodMunicipioNascimento TEXT, UFNaturalidade TEXT, NomeMae TEXT, NomePai TEXT, CartProf TEXT, RicNr TEXT, RG TEXT,
  RneNr TEXT, OcNr TEXT, CNHNumero TEXT, CartProfSerie TEXT, CartProfUF TEXT, RicOrgaoEmissor TEXT,
  RGOrgaoExpedidor TEXT, RneOrgaoEmissor TEXT, OcOrgaoEmissor TEXT, CNHUF TEXT, CNHCategoria TEXT,
  RicDtExpedicao DATETIME, RGEmissao DATETIME, RneDtExpedicao DATETIME, OcDtExpedicao DATETIME, OcDtValidade DATETIME,
  CNHVencimento DATETIME, EstrangeiroDtChegada DATETIME, EstrangeiroClassif TINYINT, ImigranteTempoResidencia TINYINT,
  ImigranteCondicaoIngresso TINYINT, EstrangeiroCasadoNoBrasil BIT DEFAULT 0, EstrangeiroFilhosNoBrasil BIT DEFAULT 0,
  Deficiencia SMALLINT, DtAlteracao DATETIME);
CREATE TABLE FuncionarioDocumentosHistoria (FuncionarioID INT, CPF TEXT, PIS TEXT, EstrangeiroPaisOrigem TEXT,
  CodMunicipioNascimento TEXT, UFNaturalidade TEXT, NomeMae TEXT, NomePai TEXT, CartProf TEXT, RicNr TEXT, RG TEXT,
  RneNr TEXT, OcNr TEXT, CNHNumero TEXT, CartProfSerie TEXT, CartProfUF TEXT, RicOrgaoEmissor TEXT,
  RGOrgaoExpedidor TEXT, RneOrgaoEmissor TEXT, OcOrgaoEmissor TEXT, CNHUF TEXT, CNHCategoria TEXT,
  RicDtExpedicao DATETIME, RGEmissao DATETIME, RneDtExpedicao DATETIME, OcDtExpedicao DATETIME, OcDtValidade DATETIME,
  CNHVencimento DATETIME, EstrangeiroDtChegada DATETIME, EstrangeiroClassif TINYINT, ImigranteTempoResidencia TINYINT,
  ImigranteCondicaoIngresso TINYINT, EstrangeiroCasadoNoBrasil BIT DEFAULT 0, EstrangeiroFilhosNoBrasil BIT DEFAULT 0,
  Deficiencia SMALLINT, DtAlteracao DATETIME);
CREATE TABLE FuncionarioEndereco (FuncionarioID INT PRIMARY KEY, Empresa SMALLINT, Matricula INT, EnderecoID INT,
  DddTelefone TEXT, Telefone TEXT, DddCelular TEXT, Celular TEXT, EMail TEXT, DtAlteracao DATETIME);
CREATE TABLE FuncionarioEnderecoHistoria (FuncionarioID INT, DtAlteracao DATETIME, DddTelefone TEXT, Telefone TEXT,
  DddCelular TEXT, Celular TEXT, EMail TEXT);
CREATE TABLE FuncionarioDependentes (FuncionarioDependenteID INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT,
  Tipo TINYINT, TipoIdent TINYINT, Identificacao TEXT, Nome TEXT, DescDependencia TEXT, Nascimento DATETIME,
  DependIRRF BIT DEFAULT 0, DependSalFam BIT DEFAULT 0, IncapTrabalho BIT DEFAULT 0, DependAssMed BIT DEFAULT 0,
  DtAlteracao DATETIME);
CREATE TABLE FuncionarioDependentesHistoria (FuncionarioDependenteID INT, DtAlteracao DATETIME, Tipo TINYINT, Nome TEXT,
  Nascimento DATETIME, Identificacao TEXT, DependIRRF BIT DEFAULT 0, DependSalFam BIT DEFAULT 0,
  IncapTrabalho BIT DEFAULT 0);
CREATE TABLE FuncionarioEstagiario (FuncionarioID INT PRIMARY KEY, InstEnsinoEnderecoId INT, AgntIntegEnderecoId INT,
  NatEstagio TEXT, NivEstagio TINYINT, AreaAtuacao TEXT, NrApolice TEXT, CnpjInstEnsino TEXT, NomeInstEnsino TEXT,
  CnpjAgntInteg TEXT, NomeAgntInteg TEXT, CpfSupervisor TEXT, NomeSupervisor TEXT, VlrBolsa CURRENCY,
  DtPrevTermino DATETIME);
CREATE TABLE FuncionarioAprendiz (FuncionarioID INT PRIMARY KEY, ModalidadeContratacao TINYINT, TpInscEstab TINYINT,
  CnpjEntidadeQualificadora TEXT, NrInscEstab TEXT, CnpjEstabAtivPraticas TEXT);
CREATE TABLE FuncionarioFerias (FuncionarioID INT PRIMARY KEY, UltPerFerIni DATETIME, UltPerFerFim DATETIME,
  UltPerFerPagto DATETIME, UltPerFerAbonoIni DATETIME, UltPerFerAqIni DATETIME, UltPerFerAqFim DATETIME,
  UltPerFerValFerias CURRENCY, UltPerFerVal1Terco CURRENCY, UltPerFerValAbono CURRENCY, UltPerFerVal13Sal CURRENCY,
  UltPerFerIRRFDesconto CURRENCY, UltPerFerINSSDesconto CURRENCY, UltPerFerDias SMALLINT);
CREATE TABLE FuncionarioFolha (FuncionarioID INT, Codigo SMALLINT, Valor CURRENCY, Unidades REAL, CodDepto INT,
  PRIMARY KEY (FuncionarioID, Codigo));
CREATE TABLE FuncionarioLancamentos (FuncionarioID INT, Codigo SMALLINT, Valor CURRENCY, Unidades REAL,
  DataCalculo DATETIME);
CREATE TABLE FuncionarioOutrasEmpresas (FuncionarioID INT, TpInscricao TINYINT, NrInscricao TEXT, CodCategTrab SMALLINT,
  ValorRemuneracao CURRENCY);
CREATE TABLE FichaT7 (FuncionarioID INT PRIMARY KEY, DiasTrabContratoInterm TEXT);

-- History
CREATE TABLE HistFolha (Id INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, DataCalculo DATETIME, TipoFolha TINYINT,
  Codigo SMALLINT, Valor CURRENCY, Unidades REAL);
CREATE TABLE HistAfastamentos (HistAfastamentosID INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, Data DATETIME,
  DataRetorno DATETIME, codMotAfast TEXT, IdEsocialMsgEvento INT DEFAULT 0, AtestadoDiasConcedidos INT, CodCid TEXT,
  AtestadoEmissorNome TEXT, AtestadoEmissorNrOc TEXT, AtestadoEmissorUfOc TEXT, AtestadoEmissorOc TINYINT, Notas TEXT);
CREATE TABLE HistCargosSalarios (HistCargosSalariosID INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT,
  DataAlteracao DATETIME, Salario CURRENCY, Motivo TEXT);
CREATE TABLE HistTransferencias (FuncionarioID INT, TipoTransf TEXT, DtTransf DATETIME, TipoInscricaoExterno TINYINT,
  NrInscricaoExterno TEXT, EmpresaOrigem SMALLINT, MatriculaOrigem INT);
CREATE TABLE HistFerias (FuncionarioID INT, ConcedInicial DATETIME, RefInicial DATETIME, RefFinal DATETIME);

-- Modules: Tomador, Ponto, Beneficios, SST/PPP
CREATE TABLE TomLancamentos (FuncionarioID INT, DataCalculo DATETIME, CodDepto INT, Codigo SMALLINT, Valor CURRENCY,
  Unidades REAL);
CREATE TABLE PontoFuncionarios (FuncionarioID INT, PerfilConfigID INT);
CREATE TABLE PontoPerfisConfiguracao (PerfilConfigID INT PRIMARY KEY, InicioAdicionalNoturno DATETIME,
  FimAdicionalNoturno DATETIME);
CREATE TABLE BenPensao (BenPensaoID INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, CpfPensionista TEXT,
  NomePensionista TEXT, DtNascimento DATETIME, CodEvento SMALLINT, CodFerias SMALLINT, Cod13 SMALLINT);
CREATE TABLE BenHistPensao (BenPensaoID INT, FuncionarioID INT, Competencia DATETIME, ValorSalario CURRENCY,
  ValorFerias CURRENCY, Valor13 CURRENCY);
CREATE TABLE BenHistAssMed (BenHistAssMedID INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, Competencia DATETIME,
  SeguradoraPlanoID INT, ValorTitular CURRENCY, ValorDependente CURRENCY, NrDependentes SMALLINT,
  FuncionarioDependenteID INT);
CREATE TABLE BenSeguradoraPlanos (SeguradoraPlanoID INT PRIMARY KEY, CodFornecedor INT);
CREATE TABLE BenTabFornecedores (CodFornecedor INT PRIMARY KEY, CNPJ TEXT, CodANS TEXT);
CREATE TABLE SstCat (Id INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, IdEsocialMsgEvento INT DEFAULT 0,
  DtAcidente DATETIME, DtObito DATETIME, DtAtendimento DATETIME, HoraAcidente INT, HorasTrabAntesAcidente INT,
  HoraAtendimento INT, TpAcidente TINYINT, TpCat TINYINT, IniciativaCat TINYINT, TpLocalAcidente TINYINT,
  TpInscLocalAcidente TINYINT, Lateralidade TINYINT, IndCatObito BIT DEFAULT 0, IndComunicacaoPolicia BIT DEFAULT 0,
  IndInternacao BIT DEFAULT 0, IndAfastamento BIT DEFAULT 0, CodSituacaoGeradora INT, CodParteAtingida INT,
  CodAgenteCausador INT, NaturezaLesao INT, DuracaoTratamento INT, IdEnderecoAcidente INT, IdProfissionalEmitente INT,
  ObsCat TEXT, ObsAtestado TEXT, DescLocalAcidente TEXT, PaisAcidente TEXT, CodPostalAcidente TEXT,
  NrInscLocalAcidente TEXT, DescComplementarLesao TEXT, DiagnosticoProvavel TEXT, CodCid TEXT);
CREATE TABLE SstMonitSaude (Id INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, IdEsocialMsgEvento INT DEFAULT 0,
  DtAso DATETIME, TpExameOcupacional TINYINT, ResultadoAso TINYINT, IdProfissionalEmitente INT,
  IdProfissionalResponsavel INT);
CREATE TABLE SstMonitSaudeExames (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdMonitSaude INT, DtExame DATETIME,
  ProcedimentoRealizado INT, ObsProcedimento TEXT, OrdemExame TINYINT, IndResultado TINYINT);
CREATE TABLE SstExpRisco (Id INTEGER PRIMARY KEY AUTOINCREMENT, FuncionarioID INT, IdEsocialMsgEvento INT DEFAULT 0,
  DtInicioCondicao DATETIME, TpAmbiente TINYINT, TpInscAmbiente TINYINT, DescSetor TEXT, NrInscAmbiente TEXT,
  DescAtividadesDesempenhadas TEXT, ObsComplementares TEXT);
CREATE TABLE SstExpRiscoAgNoc (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdExpRisco INT, CodAgenteNocivo TEXT,
  DescAgenteNocivo TEXT, TecnicaMedicao TEXT, TpAvaliacao TINYINT, UnidadeDeMedida TINYINT, UtilizaEpc TINYINT,
  UtilizaEpi TINYINT, IntensidadeConcentracao DOUBLE, LimiteDeTolerancia DOUBLE, EficaciaEpc BIT DEFAULT 0,
  EficaciaEpi BIT DEFAULT 0, MedidasProtecao BIT DEFAULT 0, CondicoesFuncionamento BIT DEFAULT 0,
  UsoIninterrupto BIT DEFAULT 0, PrazoValidade BIT DEFAULT 0, PeriodicidadeTroca BIT DEFAULT 0,
  Higienizacao BIT DEFAULT 0);
CREATE TABLE SstExpRiscoAgNocEpi (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdExpRiscoAgNoc INT, IdEpi INT);
CREATE TABLE PPPTabEpi (Id INTEGER PRIMARY KEY AUTOINCREMENT, CertificadoAprovacao INT, DocumentoAvaliacao TEXT,
  DescricaoEpi TEXT);
CREATE TABLE SstExpRiscoRespReg (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdExpRisco INT, IdProfissionalRespRegAmb INT);
CREATE TABLE SstProfissionais (Id INTEGER PRIMARY KEY AUTOINCREMENT, Nome TEXT, Cpf TEXT, NrOc TEXT, DescOc TEXT,
  UfOc TEXT, IdeOc TINYINT);
