// S-1.3 layout classes of evtInfoEmpregador (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1000
{
    /// <summary>
    /// All types below bind to this namespace, so the eSocial root and every nested element are
    /// written in it.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtInfoEmpregador/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtInfoEmpregador evtInfoEmpregador; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoEmpregador
    {
        /// <summary>
        /// Fields serialize as child elements in declaration order (ideEvento, ideEmpregador,
        /// infoEmpregador), so reordering the fields reorders the XML.
        /// </summary>
        public T_ideEvento_exclusao ideEvento; public eSocialEvtInfoEmpregadorIdeEmpregador ideEmpregador;
        public eSocialEvtInfoEmpregadorInfoEmpregador infoEmpregador; [XmlAttribute(DataType = "ID")] public string Id;
    }
    /// <summary>
    /// tpAmb and procEmi are always written, as 0 if unset, while verProc is left out when null.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_exclusao { public sbyte tpAmb, procEmi; public string verProc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoEmpregadorIdeEmpregador
    {
        public sbyte tpInsc; public string nrInsc;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoEmpregadorInfoEmpregador
    {
        /// <summary>
        /// At most one choice element is written, and its name comes from the runtime type of Item:
        /// an Inclusao object yields inclusao, Alteracao yields alteracao and Exclusao yields
        /// exclusao. A null Item writes nothing, and an object of any other type makes
        /// serialization throw.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtInfoEmpregadorInfoEmpregadorInclusao)), XmlElement("alteracao", typeof(eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao)), XmlElement("exclusao", typeof(eSocialEvtInfoEmpregadorInfoEmpregadorExclusao))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoEmpregadorInfoEmpregadorInclusao
    {
        /// <summary>
        /// Inclusao and Alteracao have the same shape but are distinct classes, because the class
        /// picks the element name in the choice above.
        /// </summary>
        public T_idePeriodo idePeriodo; public T_infoCadastro infoCadastro;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao
    {
        public T_idePeriodo idePeriodo; public T_infoCadastro infoCadastro;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoEmpregadorInfoEmpregadorExclusao
    {
        public T_idePeriodo idePeriodo;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_idePeriodo { public string iniValid; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoCadastro
    {
        /// <summary>
        /// Each Specified flag gates its sbyte: indCoop, indConstr and indOpcCP are written only
        /// when their flag is true, whereas indDesFolha and indOptRegEletron have no flag and are
        /// always written, as 0 if unset.
        /// </summary>
        public string classTrib; public sbyte indCoop; [XmlIgnore] public bool indCoopSpecified; public sbyte indConstr;
        [XmlIgnore] public bool indConstrSpecified; public sbyte indDesFolha, indOpcCP;
        [XmlIgnore] public bool indOpcCPSpecified; public sbyte indOptRegEletron; public string indTribFolhaPisPasep;
        public T_infoCadastroDadosIsencao dadosIsencao;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoCadastroDadosIsencao
    {
        /// <summary>
        /// DataType date writes only the date part in yyyy-MM-dd form and drops the time. With no
        /// Specified flags, both dates are always written whenever dadosIsencao is non-null, as the
        /// date of DateTime.MinValue if never set.
        /// </summary>
        public string ideMinLei, nrCertif; [XmlElement(DataType = "date")] public DateTime dtEmisCertif;
        [XmlElement(DataType = "date")] public DateTime dtVencCertif;
    }
}
