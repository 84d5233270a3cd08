/*
 * Maps the batch processing result for XmlSerializer. status gives the response code, text and
 * tempoEstimadoConclusao, and retornoEventos lists one evento per returned event with its Id. Each
 * evento keeps its retornoEvento content and any tot entries as unparsed XmlElements, so their
 * inner documents have to be read in a separate step.
 */
namespace Welralix.Sped.Esocial.RetornoProcessamentoLote
{
    using System.Xml;
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    [XmlRoot(Namespace = Ns.Retorno, IsNullable = false)]
    public class eSocial
    {
        public eSocialRetornoProcessamentoLoteEventos retornoProcessamentoLoteEventos;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoProcessamentoLoteEventos
    {
        public TStatus status;
        public eSocialRetornoProcessamentoLoteEventosRetornoEventos retornoEventos;
    }

    [XmlType(Namespace = Ns.Retorno)]
    public class TStatus
    {
        public int cdResposta;
        public string descResposta;
        /// <summary>
        /// Plain int with no Specified flag, so it reads as 0 when the element is absent.
        /// </summary>
        public int tempoEstimadoConclusao;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoProcessamentoLoteEventosRetornoEventos
    {
        /// <summary>
        /// Repeated evento elements sit directly under retornoEventos; when none arrive, the array
        /// stays null rather than empty.
        /// </summary>
        [XmlElement("evento")] public eSocialRetornoProcessamentoLoteEventosRetornoEventosEvento[] evento;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoProcessamentoLoteEventosRetornoEventosEvento
    {
        /// <summary>Receives the inner eSocial element of the event's return.</summary>
        public XmlElement retornoEvento;
        /// <summary>
        /// tot also repeats inline; each entry pairs a tipo attribute with one arbitrary child
        /// element held in Any.
        /// </summary>
        [XmlElement("tot")] public eSocialRetornoProcessamentoLoteEventosRetornoEventosEventoTot[] tot;
        [XmlAttribute(DataType = "ID")] public string Id;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoProcessamentoLoteEventosRetornoEventosEventoTot
    {
        [XmlAnyElement] public XmlElement Any;
        [XmlAttribute] public string tipo;
    }

    internal static class Ns
    {
        public const string Retorno = "http://www.esocial.gov.br/schema/lote/eventos/envio/retornoProcessamento/v1_3_0";
    }
}
