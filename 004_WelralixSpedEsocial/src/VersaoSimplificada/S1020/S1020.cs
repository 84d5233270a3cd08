// S-1.3 layout classes of evtTabLotacao (xsd.exe style), with only the members the event generator fills.
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1020
{
    /// <summary>
    /// Every element of the lotação table event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTabLotacao/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTabLotacao evtTabLotacao; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacao
    {
        public T_ideEvento_evtTab ideEvento; public T_ideEmpregador ideEmpregador;
        /// <summary>
        /// Id becomes an attribute of evtTabLotacao rather than an element after infoLotacao.
        /// </summary>
        public eSocialEvtTabLotacaoInfoLotacao infoLotacao; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_evtTab { public sbyte tpAmb, procEmi; public string verProc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacao
    {
        /// <summary>
        /// The runtime type of Item chooses the element: Inclusao writes inclusao, Alteracao writes
        /// alteracao and Exclusao writes exclusao. Null writes nothing, and any other type throws
        /// during serialization.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabLotacaoInfoLotacaoInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabLotacaoInfoLotacaoAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabLotacaoInfoLotacaoExclusao))] public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacaoInclusao { public T_ideLotacao ideLotacao; public T_dadosLotacao dadosLotacao; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacaoAlteracao { public T_ideLotacao ideLotacao; public T_dadosLotacao dadosLotacao; }
    [XmlType(AnonymousType = true, Namespace = Ns.Uri)] public class eSocialEvtTabLotacaoInfoLotacaoExclusao { public T_ideLotacao ideLotacao; }
    /// <summary>
    /// codLotacao and iniValid are strings that are left out when null.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_ideLotacao { public string codLotacao, iniValid; }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosLotacao
    {
        /// <summary>
        /// tpInsc is written only when tpInscSpecified is true, while tpLotacao and nrInsc drop out
        /// only when null.
        /// </summary>
        public string tpLotacao; public sbyte tpInsc; [XmlIgnore] public bool tpInscSpecified; public string nrInsc;
        /// <summary>
        /// A null fpasLotacao leaves out the whole fpasLotacao block, including fpas and codTercs.
        /// </summary>
        public T_dadosLotacaoFpasLotacao fpasLotacao;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosLotacaoFpasLotacao { public string fpas, codTercs; }
}
