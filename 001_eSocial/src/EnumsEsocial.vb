''' <summary>
''' eSocial event numbers, with marker members that open each group, plus enums for communication
''' stages, processing progress steps, fixed lookup lists and item categories. Each event member
''' carries its code as its numeric value, so S2200 equals 2200 and values sort by code.
''' </summary>
Friend Enum EsocialTipoEvento
    ''' <summary>
    ''' Declared first but valued above every other member, so it falls in no group the markers
    ''' open, and declaration order differs from numeric order.
    ''' </summary>
    S1000Remover = 100099
    ''' <summary>
    ''' Each marker shares its value with the first event of its group, so ToString on 1000 may
    ''' return either name.
    ''' </summary>
    InicioTabelas = 1000
    S1000 = 1000
    S1005 = 1005
    S1010 = 1010
    S1020 = 1020
    S1030 = 1030
    S1035 = 1035
    S1040 = 1040
    S1050 = 1050
    S1060 = 1060
    S1070 = 1070
    S1080 = 1080

    InicioPeriodicos = 1200
    S1200 = 1200
    S1202 = 1202
    S1207 = 1207
    S1210 = 1210
    S1250 = 1250
    S1260 = 1260
    S1270 = 1270
    S1280 = 1280
    S1295 = 1295
    S1298 = 1298
    S1299 = 1299
    S1300 = 1300

    InicioNaoPeriodicos = 2190
    S2190 = 2190
    S2200 = 2200
    S2205 = 2205
    S2206 = 2206
    S2210 = 2210
    S2220 = 2220
    S2230 = 2230
    S2231 = 2231
    S2240 = 2240
    S2241 = 2241
    S2250 = 2250
    S2260 = 2260
    S2298 = 2298
    S2299 = 2299
    S2300 = 2300
    S2306 = 2306
    S2399 = 2399

    S2400 = 2400
    S2405 = 2405
    S2410 = 2410
    S2416 = 2416
    S2418 = 2418
    S2420 = 2420

    S3000 = 3000

    S5001 = 5001
    S5002 = 5002
    S5003 = 5003

    S5011 = 5011
    S5012 = 5012
    S5013 = 5013
    S8299 = 8299
End Enum

''' <summary>
''' Starts at one, so a zero value names no stage.
''' </summary>
Friend Enum EtapaComunicacao
    EnvioLote = 1
    RetornoEnvioLote
    RetornoProcessamento
End Enum

''' <summary>
''' Zero-based, so ProcessoEventosIniciando is also the default value.
''' </summary>
Friend Enum EtapasProcessoMensageria
    ProcessoEventosIniciando
    ProcessoEventosCancelado
    ProcessoEventosCompletou
    ProcessoEventoIniciando
    ProcessoEventoIgnorado
    ProcessoEventoFalhou
    ProcessoEventoCompletou
    CriacaoDoLoteIniciando
    CriacaoDoLoteFalhou
    CriacaoDoLoteCompletou
    EnvioDoLoteIniciando
    EnvioDoLoteFalhou
    EnvioDoLoteCompletou
    ConsultaAoLoteIniciando
    ConsultaAoLoteFalhouNovaTentativa
    ConsultaAoLoteFalhou
    ConsultaAoLoteCompletou
    LoteProcessadoFalhas
    LoteProcessadoSucesso
End Enum

Friend Enum EListasFixas
    EsocialNaturezaRubricas
    EsocialRubricaIncidCp
    EsocialRubricaIncidIrrf
    EsocialRubricaIncidFgts
    EsocialRubricaIncidSind
    EsocialClassificacaoTributaria
    EsocialTiposLotacaoTributaria
    EsocialClassificacaoTrabEstrangeiro
    EsocialMotivosAfastamento
    EsocialMotivosDesligamento
    EsocialTiposAvisoPrevio
    EsocialIndCooperativa
    EsocialIndConstrutora
    EsocialIndDesoneracao
    EsocialOpcaoRegEletronico
    EsocialOpcaoRegPonto
    EsocialRegimeJornada
    EsocialTipoJornada
    EsocialTipoContratoTempoParcial
    EsocialNaturezaEstagio
    EsocialNivelEstagio
    EsocialTipoCaepf
    EsocialIndContratacaoAprendiz
End Enum

Public Enum CatEvento
    Indefinido
    Vencimento
    Desconto
    Base
    Provisao
End Enum
