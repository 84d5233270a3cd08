/*
 * Holds an inscription type and its digits-only number. The constructor casts the short code
 * without validating it, and the validity check defers to the length rule in Helpers.
 */
namespace Welralix.Sped.Esocial
{
    public class IdePessoa
    {
        public TiposInscricao TipoInscricao;
        public sbyte TipoInscricaoArquivo;
        public string NrInscricao;

        public IdePessoa(short tipoInscricao, string nrInscricao)
        {
            TipoInscricao = (TiposInscricao)tipoInscricao;
            TipoInscricaoArquivo = (sbyte)TipoInscricao;
            NrInscricao = Helpers.FiltrarNumeros(nrInscricao);
        }

        public bool NumeroInscricaoValido()
        {
            return Helpers.NumeroInscricaoValido(TipoInscricao, NrInscricao);
        }
    }
}
