/*
 * Person kinds read from a certificate; numbering starts at 1, so 0 means none.
 */
namespace Welralix.Sped
{
    public enum TipoPessoa
    {
        Juridica = 1,
        Fisica
    }
}
