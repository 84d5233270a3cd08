// eSocial layout 2.5 (v02_05_00) classes of event S-1000, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1000
{
    /// <summary>
    /// Every class below takes this namespace, so all of them serialize in the S-1000 event
    /// namespace; the same-named TIdeCadastro and TEmpregador in the other event files are distinct
    /// CLR types and cannot be assigned here.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtInfoEmpregador/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtInfoEmpregador evtInfoEmpregador;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtInfoEmpregador {
        public TIdeCadastro ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtInfoEmpregadorInfoEmpregador infoEmpregador;
        /// <summary>
        /// Written as the Id attribute of evtInfoEmpregador; a null Id is left out of the output.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeCadastro {
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtInfoEmpregadorInfoEmpregador {
        /// <summary>
        /// Item holds exactly one of three operations: the serializer picks the element name from
        /// Item's runtime type, so an Inclusao instance is written as inclusao, and a value of any
        /// other type fails at serialization.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtInfoEmpregadorInfoEmpregadorInclusao)), XmlElement("alteracao", typeof(eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao)), XmlElement("exclusao", typeof(eSocialEvtInfoEmpregadorInfoEmpregadorExclusao))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtInfoEmpregadorInfoEmpregadorInclusao {
        public TIdePeriodo idePeriodo;
        public TInfoEmpregador infoCadastro;
    }
    /// <summary>
    /// It has the same fields as the inclusion type but is a distinct class, because the choice
    /// above maps each element name to its own type; copying between the two must be done field by
    /// field.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao {
        public TIdePeriodo idePeriodo;
        public TInfoEmpregador infoCadastro;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtInfoEmpregadorInfoEmpregadorExclusao {
        public TIdePeriodo idePeriodo;
    }
    [XmlType(Namespace = Ns.V)] public class TIdePeriodo {
        /// <summary>
        /// A plain string, so whatever text is set is written verbatim with no format check.
        /// </summary>
        public string iniValid;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregador {
        public string nmRazao;
        public string classTrib;
        public string natJurid;
        public sbyte indCoop;
        /// <summary>
        /// Each Specified flag decides whether its value field is written: with indCoopSpecified
        /// false, indCoop is omitted whatever its value. On reading, the flag is set to true when
        /// the element is present.
        /// </summary>
        [XmlIgnore] public bool indCoopSpecified;
        public sbyte indConstr;
        [XmlIgnore] public bool indConstrSpecified;
        /// <summary>
        /// Value fields without a Specified partner are always written, so an unset indDesFolha
        /// goes out as 0.
        /// </summary>
        public sbyte indDesFolha;
        public sbyte indOpcCP;
        [XmlIgnore] public bool indOpcCPSpecified;
        public sbyte indOptRegEletron;
        public string indEntEd;
        public string indEtt;
        public string nrRegEtt;
        public TInfoEmpregadorDadosIsencao dadosIsencao;
        public TInfoEmpregadorContato contato;
        /// <summary>
        /// XmlElement on a list writes one softwareHouse element per entry with no wrapper; a null
        /// list writes none.
        /// </summary>
        [XmlElement] public List<TInfoEmpregadorSoftwareHouse> softwareHouse;
        public TInfoEmpregadorInfoComplementares infoComplementares;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregadorDadosIsencao {
        public string ideMinLei;
        public string nrCertif;
        /// <summary>
        /// DataType date writes only the yyyy-MM-dd part and drops any time of day.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtEmisCertif;
        [XmlElement(DataType = "date")] public DateTime dtVencCertif;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregadorContato {
        public string nmCtt;
        public string cpfCtt;
        public string foneFixo;
        public string email;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregadorSoftwareHouse {
        public string cnpjSoftHouse;
        public string nmRazao;
        public string nmCont;
        public string telefone;
        public string email;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregadorInfoComplementares {
        public TInfoEmpregadorInfoComplementaresSituacaoPJ situacaoPJ;
        public TInfoEmpregadorInfoComplementaresSituacaoPF situacaoPF;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregadorInfoComplementaresSituacaoPJ {
        public sbyte indSitPJ;
    }
    [XmlType(Namespace = Ns.V)] public class TInfoEmpregadorInfoComplementaresSituacaoPF {
        public sbyte indSitPF;
    }
}
