/*
 * Maps the answer returned after a batch is sent, for XmlSerializer to read. The status block
 * gives cdResposta and descResposta, and dadosRecepcaoLote gives the reception time and
 * protocoloEnvio, a field whose name matches the one the batch query sends.
 */
namespace Welralix.Sped.Esocial.RetornoEnvioLoteEventos
{
    using System;
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    [XmlRoot(Namespace = Ns.Retorno, IsNullable = false)]
    public class eSocial
    {
        public eSocialRetornoEnvioLoteEventos retornoEnvioLoteEventos;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoEnvioLoteEventos
    {
        public TStatus status;
        public TDadosRecepcaoLote dadosRecepcaoLote;
    }

    [XmlType(Namespace = Ns.Retorno)]
    public class TStatus
    {
        public int cdResposta;
        public string descResposta;
    }

    [XmlType(Namespace = Ns.Retorno)]
    public class TDadosRecepcaoLote
    {
        /// <summary>
        /// Read as xs:dateTime, so the time of day is kept, unlike the date-typed fields in the
        /// event classes.
        /// </summary>
        public DateTime dhRecepcao;
        public string protocoloEnvio;
    }

    internal static class Ns
    {
        public const string Retorno = "http://www.esocial.gov.br/schema/lote/eventos/envio/retornoEnvio/v1_1_0";
    }
}
