/*
 * Extends the person identification with the inscription number used in files. CPF employers and
 * four listed legal-nature codes keep the full number, other employers keep the first eight CNPJ
 * digits, and an invalid inscription yields an empty string.
 */
namespace Welralix.Sped.Esocial
{
    public class IdeEmpregador : IdePessoa
    {
        public string NrInscricaoArquivo;

        public IdeEmpregador(short tipoInscricao, string nrInscricao, string naturezaJuridicaComHifen) :
            base(tipoInscricao, nrInscricao)
        {
            NrInscricaoArquivo = NumeroInscricaoArquivo(naturezaJuridicaComHifen);
        }

        private string NumeroInscricaoArquivo(string naturezaJuridicaComHifen)
        {
            if (!NumeroInscricaoValido())
                return string.Empty;

            if (TipoInscricao == TiposInscricao.Cpf)
                return NrInscricao;

            switch (naturezaJuridicaComHifen)
            {
                case "101-5":
                case "104-0":
                case "107-4":
                case "116-3":
                    return NrInscricao;
            }

            // Reaching this line implies a valid 14-digit Cnpj, so the substring cannot go out of
            // range.
            return NrInscricao.Substring(0, 8);
        }
    }
}
