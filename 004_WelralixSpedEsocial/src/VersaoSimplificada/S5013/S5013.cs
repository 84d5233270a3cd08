namespace Welralix.Sped.Esocial.VersaoSimplificada.S5013
{
    // Types the existing eSocialEvtFGTSInfoFGTSIdeEstabIdeLotacaoInfoBaseFGTS refers to; no code reads them.
    public class eSocialEvtFGTSInfoFGTSIdeEstabIdeLotacaoInfoBaseFGTSBasePerApur { }
    public class eSocialEvtFGTSInfoFGTSIdeEstabIdeLotacaoInfoBaseFGTSInfoBasePerAntE { }
}
