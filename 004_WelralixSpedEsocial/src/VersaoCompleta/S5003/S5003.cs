/*
 * Binds the evtBasesFGTS document to objects. Under the root, ideEvento carries perApur, and
 * infoFGTS splits into two lists. ideEstabLot entries hold worker records keyed by matricula and
 * codCateg, whose infoBaseFGTS groups repeated basePerApur values. infoDpsFGTS holds worker
 * records with repeated dpsPerApur values. Every type is anonymous and bound to Ns.Evt.
 */
namespace Welralix.Sped.Esocial.VersaoCompleta.S5003
{
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    [XmlRoot(Namespace = Ns.Evt, IsNullable = false)]
    public class eSocial
    {
        public eSocialEvtBasesFGTS evtBasesFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTS
    {
        public eSocialEvtBasesFGTSIdeEvento ideEvento;
        public eSocialEvtBasesFGTSInfoFGTS infoFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSIdeEvento
    {
        public string perApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTS
    {
        /// <summary>
        /// The repeated ideEstabLot elements sit directly inside infoFGTS with no wrapper, because
        /// XmlElement flattens the array.
        /// </summary>
        [XmlElement("ideEstabLot")] public eSocialEvtBasesFGTSInfoFGTSIdeEstabLot[] ideEstabLot;
        /// <summary>
        /// XmlArrayItem without XmlElement turns infoDpsFGTS into a wrapper element holding one
        /// infoTrabDps element per array entry, so this list nests one level deeper than
        /// ideEstabLot; a null array leaves out the wrapper.
        /// </summary>
        [XmlArrayItem("infoTrabDps", IsNullable = false)] public eSocialEvtBasesFGTSInfoFGTSInfoTrabDps[] infoDpsFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabLot
    {
        public string codLotacao;
        /// <summary>
        /// Fields serialize in declaration order, so the flattened infoTrabFGTS elements always
        /// follow codLotacao.
        /// </summary>
        [XmlElement("infoTrabFGTS")] public eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTS[] infoTrabFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTS
    {
        public string matricula;
        public string codCateg;
        public eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTSInfoBaseFGTS infoBaseFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTSInfoBaseFGTS
    {
        [XmlElement("basePerApur")] public eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTSInfoBaseFGTSBasePerApur[] basePerApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabLotInfoTrabFGTSInfoBaseFGTSBasePerApur
    {
        /// <summary>
        /// tpValor and remFGTS have no Specified flags, so both are always written, as 0 when
        /// unset.
        /// </summary>
        public int tpValor;
        public decimal remFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSInfoTrabDps
    {
        public string matricula;
        public string codCateg;
        [XmlElement("dpsPerApur")] public eSocialEvtBasesFGTSInfoFGTSInfoTrabDpsDpsPerApur[] dpsPerApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSInfoTrabDpsDpsPerApur
    {
        /// <summary>
        /// Like basePerApur, each dpsPerApur entry always writes tpDps and dpsFGTS, even when they
        /// are 0.
        /// </summary>
        public int tpDps;
        public decimal dpsFGTS;
    }

    internal static class Ns
    {
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtBasesFGTS/v02_05_00";
    }
}
