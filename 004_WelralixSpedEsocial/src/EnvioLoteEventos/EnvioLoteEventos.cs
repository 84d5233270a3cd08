/*
 * Maps the batch-submission XML for XmlSerializer. An eSocial root wraps envioLoteEventos, which
 * carries the employer and transmitter identification, a grupo attribute and an eventos list. Each
 * listed evento is a TArquivoEsocial whose Any field holds an already-built event document as a
 * raw XmlElement under an Id attribute, so event classes from any namespace can be embedded
 * without this file knowing their types.
 */
namespace Welralix.Sped.Esocial.EnvioLoteEventos
{
    using System.Xml;
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Lote)]
    [XmlRoot(Namespace = Ns.Lote, IsNullable = false)]
    public class eSocial
    {
        public eSocialEnvioLoteEventos envioLoteEventos;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Lote)]
    public class eSocialEnvioLoteEventos
    {
        public TIdeEmpregador ideEmpregador;
        public TIdeTransmissor ideTransmissor;
        public eSocialEnvioLoteEventosEventos eventos;
        /// <summary>
        /// Written as an attribute from a plain int; GrupoEnvio's values 1 to 3 fit when cast.
        /// </summary>
        [XmlAttribute] public int grupo;
    }

    [XmlType(Namespace = Ns.Lote)]
    public class TIdeEmpregador
    {
        public sbyte tpInsc;
        public string nrInsc;
    }

    [XmlType(Namespace = Ns.Lote)]
    public class TIdeTransmissor
    {
        public sbyte tpInsc;
        public string nrInsc;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Lote)]
    public class eSocialEnvioLoteEventosEventos
    {
        /// <summary>
        /// One evento element per array entry, written directly under eventos with no extra
        /// wrapper.
        /// </summary>
        [XmlElement("evento")] public TArquivoEsocial[] evento;
    }

    [XmlType(Namespace = Ns.Lote)]
    public class TArquivoEsocial
    {
        [XmlAnyElement] public XmlElement Any;
        [XmlAttribute(DataType = "ID")] public string Id;
    }

    internal static class Ns
    {
        public const string Lote = "http://www.esocial.gov.br/schema/lote/eventos/envio/v1_1_1";
    }
}
