''' <summary>
''' Shared enums for docking, drop-down state, status bar panels, database open options, payroll
''' types, averages, salaries and event codes. Several start at one, so a zero value names no
''' member. Some are bit flags meant to be combined, and EvtCod carries range bounds that overlap
''' its named codes.
''' </summary>
Public Enum DockSide
    Left
    Right
End Enum

Public Enum DropState
    Dropping
    Dropped
    Closing
    Closed
End Enum

Public Enum EStatusBarPanels
    LeftContentPanel = 1
    DatabasePathPanel
    DatabaseTypePanel
    DatePanel
    UserNamePanel
End Enum

''' <summary>
''' Powers of two that combine with Or; for example, cbdAbrirExclusivo Or cbdNaoNotificarJanelas is
''' 10, and a test with And isolates each option.
''' </summary>
Friend Enum EOpcoesCarregaBD
    cbdNaoVerificarExclusividade = 1
    cbdAbrirExclusivo = 2
    cbdNaoMexerNasJanelas = 4
    cbdNaoNotificarJanelas = 8
    cbdAbrirSemSenha = 16
    cbdNaoAdicionarEmRecentes = 32
    cbdFecharDefinitivamente = 64
End Enum

Friend Enum EOperacoesCarregaBD
    cbdFechaBD
    cbdAbreBD
    cbdCompleto
End Enum

Public Enum ETipoBd
    BdCorrente
    BdHistoria
    BdCopia
End Enum


Public Enum TipoMedia
    AvPrevio
    Sal13
    FerPer1
    FerPer2
    ValAgreg
End Enum

Public Enum TipoValorMedia
    MediaHsExtras
    MediaHsNormais
    MediaValVariaveis
    ValorAgregado
End Enum

Friend Enum TabRubrica
    Indefinido
    Geral
    Ferias
End Enum

Public Enum TratarQual
    Lancamento
    Folha
End Enum

Public Enum TipoSalario
    Mensalista = 1
    Horista
    HoristaVariavel
    ProLabore
    Autonomo
    RemVariavel
    Outros
End Enum

Public Enum Parentesco
    Filho = 1
    Conjuge
    Pai
    Mae
    Outros
End Enum

Public Enum TipoVale
    ValeTransporte
    ValeRefeicao
End Enum

Public Enum TipoEvento
    Valor = 1
    Horas
    Dias
    Formula
    HorasDias
    HorasForm
End Enum

''' <summary>
''' The generators walk From Sal13Parcela1 To a later member, so the order of the values matters.
''' </summary>
Public Enum TipoFolha
    ''' <summary>
    ''' Members count up from 1 to 14 without gaps, so From Sal13Parcela1 To Plr visits 3, 4 and 5,
    ''' including Adiantamento; the explicit 11 on Dissidio keeps the sequence unbroken.
    ''' </summary>
    Folha = 1
    Sal13
    Sal13Parcela1
    Adiantamento
    Plr
    Rescisao
    Ferias
    Sal13Parcela3
    Sal13Parcela5
    Sal13Parcela6
    Dissidio = 11
    RescisaoComplementar = 12
    Sal13Sal
    FolhaComplementar
End Enum

''' <summary>
''' Single bits grouped in threes with the suffixes HN, HE and VV; Salario13HN Or Salario13HE gives
''' 24, and FaltasInjust is the lone 4096 bit.
''' </summary>
Public Enum FlagsMedias
    AvPrevIndHN = 1
    AvPrevIndHE = 2
    AvPrevIndVV = 4
    Salario13HN = 8
    Salario13HE = 16
    Salario13VV = 32
    FerVencHN = 64
    FerVencHE = 128
    FerVencVV = 256
    FerPropHN = 512
    FerPropHE = 1024
    FerPropVV = 2048
    FaltasInjust = 4096
End Enum


Public Enum TipoCalculo
    Nenhum
    Folha
    FolhaIndiv
    FolhaFech
    Adiantamento
    AdiantIndiv
    PrimParc
    PrimParcIndiv
    SegParc
    SegParcIndiv
    TercParc
    Rescisao
    RescisaoCompl
    Ferias
    FeriasColetivas
    RescColetiva
End Enum


''' <summary>
''' Bounds share values with codes: VencIni, EventosIni and SalBase are all 1, and BasesFim equals
''' FgtsAcresc at 298, so ToString may return any alias.
''' </summary>
Public Enum EvtCod
    EventosIni = 1
    EventosFim = 333
    VencIni = 1
    VencFim = 159
    DescIni = 160
    DescFim = 269
    BasesIni = 270
    BasesFim = 298
    ''' <summary>
    ''' ProvIni to ProvFim (274 to 282) lies inside BasesIni to BasesFim (270 to 298), so EncProLab
    ''' matches both ranges; codes 299 to 333 fall past BasesFim but within EventosFim.
    ''' </summary>
    ProvIni = 274
    ProvFim = 282

    'Proventos
    SalBase = 1
    Salario = 2
    SalFamilia = 3
    Parc1Sal13 = 4
    Sal13 = 5
    AdiantVenc = 6

    'Descontos
    Inss = 161
    Irrf = 162
    AdiantSal13 = 164
    AdiantDesc = 165

    'Provisões
    EncEmpresa = 271
    EncTerceiros = 272
    FgtsNaGrfc = 273
    EncProLab = 274
    Livre1 = 275
    Livre2 = 276
    Livre3 = 277

    'Irrf
    IrrfRendBrutoFer = 278
    IrrfRendBruto13 = 279
    IrrfRetencao = 280
    IrrfDeducaoInss = 281
    IrrfRendBruto = 282


    'Bases de cálculo
    MedHsNormais = 283
    MedHsExtras = 284
    MedValVar = 285
    ValAgregados = 286
    BaseInss13 = 287
    BaseIrrf13 = 288
    BaseInssFer = 289
    BaseIrrfFer = 290
    BaseInss = 291
    BaseIrrf = 292
    BaseFgts = 293
    Fgts = 294
    Liquido = 295

    BTotalInss = 296
    BProLabAut = 297

    FgtsAcresc = 298

    'GRFC
    EncSat = 299
    AcrescSat = 300
    Deducoes = 301

    'GPS
    InssSegurados = 302

    'MPW
    EncSalario = 303
    EncFerias = 304
    Enc13 = 305
    GpsCampo6 = 306
    GpsDedSalMater = 307

    'INFORM
    Fgts13 = 308

    'PIS
    BasePis = 309
    ValorPis = 310

    'FGTS
    BaseFGTSMes = 328
    DepFGTSMes = 329
    BaseFGTS13 = 330
    DepFGTS13 = 331
    BaseFGTSRescisao = 332
    DepFGTSRescisao = 333


End Enum

Public Enum Atividade
    Ativo = 1
    Afastado
    Desligado
    RescCompl
End Enum

''' <summary>
''' Character codes Edicao reads in a Unicode byte array.
''' </summary>
Friend Enum eASCII As Byte
    ''' <summary>
    ''' ZERO through NINE bound a digit test, 48 to 57 inclusive, and As Byte matches the array's
    ''' element type.
    ''' </summary>
    SPACE = 32
    COMMA = 44
    DASH = 45
    DOT = 46
    ZERO = 48
    NINE = 57
End Enum

''' <summary>
''' Eventos.TipoRubrica of the holiday and termination items.
''' </summary>
Public Enum TipoRubrica
    ''' <summary>
    ''' Only 3 and 4 are named; any other value cast to TipoRubrica prints as its number.
    ''' </summary>
    trFerias = 3
    trRescisao = 4
End Enum

''' <summary>
''' indApurIR 0: income tax worked out from the payroll sent to eSocial.
''' </summary>
Public Enum InYesNo
    ''' <summary>
    ''' The only member, and also the enum's default.
    ''' </summary>
    No = 0
End Enum
