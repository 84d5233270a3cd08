namespace Welralix.Sped.Esocial.VersaoCompleta.S1260
{
    // Type the existing eSocialEvtComProdInfoComProdIdeEstabelTpComerc refers to; no code fills it.
    public class eSocialEvtComProdInfoComProdIdeEstabelTpComercIdeAdquir { }
}
