// eSocial layout 2.5 (v02_05_00) classes of evtTabLotacao (xsd.exe style), with only the members the event generator fills.
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1020
{
    /// <summary>
    /// Namespace applied to every S-1020 type below.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTabLotacao/v02_05_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTabLotacao evtTabLotacao; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacao
    {
        public TIdeCadastro ideEvento; public TEmpregador ideEmpregador;
        public eSocialEvtTabLotacaoInfoLotacao infoLotacao; [XmlAttribute(DataType = "ID")] public string Id;
    }
    /// <summary>
    /// One declaration gives tpAmb and procEmi the same sbyte type; both are always written, and
    /// verProc is written unless it is null.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class TIdeCadastro { public sbyte tpAmb, procEmi; public string verProc; }
    [XmlType(Namespace = Ns.Uri)] public class TEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacao
    {
        /// <summary>
        /// Item's runtime type picks inclusao, alteracao or exclusao; any other object makes
        /// serialization fail.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabLotacaoInfoLotacaoInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabLotacaoInfoLotacaoAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabLotacaoInfoLotacaoExclusao))] public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacaoInclusao { public TIdeLotacao ideLotacao; public TDadosLotacao dadosLotacao; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacaoAlteracao { public TIdeLotacao ideLotacao; public TDadosLotacao dadosLotacao; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacaoExclusao { public TIdeLotacao ideLotacao; }
    /// <summary>
    /// codLotacao and iniValid are plain strings, written in declaration order, which is the order
    /// the serializer uses for elements.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class TIdeLotacao { public string codLotacao, iniValid; }
    [XmlType(Namespace = Ns.Uri)] public class TDadosLotacao
    {
        /// <summary>
        /// tpInsc is omitted unless tpInscSpecified is true, while nrInsc is omitted only when it
        /// is null, so the two can go out independently.
        /// </summary>
        public string tpLotacao; public sbyte tpInsc; [XmlIgnore] public bool tpInscSpecified; public string nrInsc;
        public TDadosLotacaoFpasLotacao fpasLotacao;
    }
    /// <summary>
    /// fpas and codTercs are strings, so any leading zeros are kept.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class TDadosLotacaoFpasLotacao { public string fpas, codTercs; }
}
