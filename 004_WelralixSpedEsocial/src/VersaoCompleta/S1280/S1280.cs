/*
 * Maps the S-1280 event onto XmlSerializer classes. The root eSocial element wraps the event, and
 * the identification, employer, contribution-replacement and concurrent-activity blocks each use
 * the evtInfoComplPer namespace from Ns, so their elements serialize into it. Enum fields are
 * written as the digit strings given in their XmlEnum attributes.
 */
namespace Welralix.Sped.Esocial.VersaoCompleta.S1280
{
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    [XmlRoot(Namespace = Ns.Evt, IsNullable = false)]
    public class eSocial
    {
        public eSocialEvtInfoComplPer evtInfoComplPer;
    }

    [XmlType(Namespace = Ns.Evt)]
    public class TIdeEveFopag
    {
        /// <summary>
        /// The default 0 matches no member, so indRetif must be set to Original before serializing,
        /// or XmlSerializer rejects the value.
        /// </summary>
        public TIdeEventoIndRetificacao indRetif;
        public sbyte indApuracao;
        public string perApur;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }

    [XmlType(Namespace = Ns.Evt)]
    public enum TIdeEventoIndRetificacao
    {
        [XmlEnum("1")] Original = 1
    }

    [XmlType(Namespace = Ns.Evt)]
    public class TEmpregador
    {
        public sbyte tpInsc;
        public string nrInsc;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtInfoComplPerInfoSubstPatr
    {
        /// <summary>
        /// Written as "1" or "2". Leaving the field at 0 likewise fails serialization.
        /// </summary>
        public TInfoSubstPatrIndSubstPatr indSubstPatr;
        public decimal percRedContrib;
    }

    /// <summary>1 = contribution wholly replaced (no reduction percentage), 2 = partly replaced.</summary>
    [XmlType(Namespace = Ns.Evt)]
    public enum TInfoSubstPatrIndSubstPatr
    {
        [XmlEnum("1")] NãoOptante = 1,
        [XmlEnum("2")] Optante = 2
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtInfoComplPerInfoSubstPatrOpPort { }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtInfoComplPerInfoAtivConcom
    {
        /// <summary>
        /// Both decimals are always written, as 0 when unset, because neither has a Specified
        /// companion.
        /// </summary>
        public decimal fatorMes;
        public decimal fator13;
    }

    internal static class Ns
    {
        /// <summary>
        /// This must stay a const, because the attribute arguments above need compile-time
        /// constants.
        /// </summary>
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtInfoComplPer/v02_05_00";
    }
}
