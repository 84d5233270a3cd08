/*
 * Pairs a deserialized event return with its database record so that both can be passed around as
 * a single value.
 */
using Welralix.DAL;
using Welralix.DAL.Models;
using Welralix.Sped.Esocial.RetornoEvento;

namespace Welralix.Sped.Esocial
{
    public struct RetornoEventoBundle
    {
        public eSocial RetornoEvento;
        public EsocialMsgEvento DbEvento;

        public RetornoEventoBundle(eSocial retornoEvento, EsocialMsgEvento dbEvento)
        {
            RetornoEvento = retornoEvento;
            DbEvento = dbEvento;
        }
    }
}
