/*
 * Describes the XML sent to ask for a batch's processing result: an eSocial root wraps
 * consultaLoteEventos, whose single field protocoloEnvio has the same name as the protocol field
 * in the send-return classes.
 */
namespace Welralix.Sped.Esocial.ConsultaLoteEventos
{
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Consulta)]
    [XmlRoot(Namespace = Ns.Consulta, IsNullable = false)]
    public class eSocial
    {
        public eSocialConsultaLoteEventos consultaLoteEventos;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Consulta)]
    public class eSocialConsultaLoteEventos
    {
        public string protocoloEnvio;
    }

    internal static class Ns
    {
        public const string Consulta = "http://www.esocial.gov.br/schema/lote/eventos/envio/consulta/retornoProcessamento/v1_0_0";
    }
}
