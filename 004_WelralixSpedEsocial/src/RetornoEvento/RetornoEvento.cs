/*
 * Maps one event's processing result for XmlSerializer. retornoEvento carries an Id attribute, a
 * processamento block with the response code, text, processing time and a list of occurrences, and
 * a recibo block with the receipt number. Value fields such as cdResposta read as 0 when their
 * element is absent, while missing blocks leave their reference fields null.
 */
namespace Welralix.Sped.Esocial.RetornoEvento
{
    using System;
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    [XmlRoot(Namespace = Ns.Retorno, IsNullable = false)]
    public class eSocial
    {
        public eSocialRetornoEvento retornoEvento;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoEvento
    {
        public TDadosProcessamentoEvento processamento;
        public eSocialRetornoEventoRecibo recibo;
        /// <summary>
        /// The Id attribute stays null when the incoming element has none.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }

    [XmlType(Namespace = Ns.Retorno)]
    public class TDadosProcessamentoEvento
    {
        public int cdResposta;
        public string descResposta;
        public DateTime dhProcessamento;
        /// <summary>
        /// XmlArrayItem makes ocorrencias a wrapper element with one ocorrencia child per entry;
        /// when the wrapper is missing the array stays null, so check it before iterating.
        /// </summary>
        [XmlArrayItem("ocorrencia", IsNullable = false)] public TOcorrenciasOcorrencia[] ocorrencias;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class TOcorrenciasOcorrencia
    {
        /// <summary>
        /// tipo is a byte, so it only holds values from 0 to 255.
        /// </summary>
        public byte tipo;
        public int codigo;
        public string descricao;
        public string localizacao;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Retorno)]
    public class eSocialRetornoEventoRecibo
    {
        public string nrRecibo;
    }

    internal static class Ns
    {
        public const string Retorno = "http://www.esocial.gov.br/schema/evt/retornoEvento/v1_2_1";
    }
}
