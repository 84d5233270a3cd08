namespace Welralix.Sped.Esocial.VersaoCompleta.S1270
{
    // Types the existing eSocialEvtContratAvNP refers to; no code fills them.
    public class TIdeEveFopagMensal { }
    public class TEmpregador { }
    public class eSocialEvtContratAvNPRemunAvNP { }
}
