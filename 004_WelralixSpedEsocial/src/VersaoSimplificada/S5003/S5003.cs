/*
 * Maps evtBasesFGTS XML into objects, nesting ideEstab, ideLotacao and infoTrabFGTS arrays down to
 * one infoBaseFGTS per worker entry. Each infoBaseFGTS holds the amounts in its basePerApur array.
 * Every array is filled straight from repeated elements with no wrappers, and elements without a
 * field here are skipped on reading.
 */
namespace Welralix.Sped.Esocial.VersaoSimplificada.S5003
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
        [XmlElement("ideEstab")] public eSocialEvtBasesFGTSInfoFGTSIdeEstab[] ideEstab;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstab
    {
        [XmlElement("ideLotacao")] public eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacao[] ideLotacao;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacao
    {
        public string codLotacao;
        [XmlElement("infoTrabFGTS")] public eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTS[] infoTrabFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTS
    {
        public string matricula;
        public string codCateg;
        /// <summary>
        /// infoBaseFGTS is mapped as a single element, not as an array.
        /// </summary>
        public eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTSInfoBaseFGTS infoBaseFGTS;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTSInfoBaseFGTS
    {
        /// <summary>
        /// basePerApur entries are stored in document order.
        /// </summary>
        [XmlElement("basePerApur")] public eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTSInfoBaseFGTSBasePerApur[] basePerApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesFGTSInfoFGTSIdeEstabIdeLotacaoInfoTrabFGTSInfoBaseFGTSBasePerApur
    {
        /// <summary>
        /// tpValor must be integer text. A missing remFGTS reads as 0.
        /// </summary>
        public int tpValor;
        public decimal remFGTS;
        public decimal dpsFGTS;
        /// <summary>
        /// dpsFGTSSpecified is set when dpsFGTS was present in the XML, which tells an absent
        /// deposit apart from a deposit of 0.
        /// </summary>
        [XmlIgnore] public bool dpsFGTSSpecified;
    }

    internal static class Ns
    {
        /// <summary>
        /// The serializer matches the root against this URI, so XML in any other namespace does not
        /// load into these classes.
        /// </summary>
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtBasesFGTS/v_S_01_03_00";
    }
}
