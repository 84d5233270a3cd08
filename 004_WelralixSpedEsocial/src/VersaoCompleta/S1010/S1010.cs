// eSocial layout 2.5 (v02_05_00) classes of event S-1010, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1010
{
    /// <summary>
    /// Namespace of every S-1010 class below; elements of these types serialize into it.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTabRubrica/v02_05_00"; }
    /// <summary>
    /// Serializes as the eSocial root with evtTabRubrica as its only child.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTabRubrica evtTabRubrica;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabRubrica {
        public TIdeCadastro ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTabRubricaInfoRubrica infoRubrica;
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabRubricaInfoRubrica {
        /// <summary>
        /// Item's runtime type chooses inclusao, alteracao or exclusao; all three carry ideRubrica,
        /// and only the first two carry dadosRubrica.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabRubricaInfoRubricaInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabRubricaInfoRubricaAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabRubricaInfoRubricaExclusao))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabRubricaInfoRubricaInclusao {
        public TIdeRubrica ideRubrica;
        public TDadosRubrica dadosRubrica;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabRubricaInfoRubricaAlteracao {
        public TIdeRubrica ideRubrica;
        public TDadosRubrica dadosRubrica;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabRubricaInfoRubricaExclusao {
        public TIdeRubrica ideRubrica;
    }
    /// <summary>
    /// codRubr and ideTabRubr form a pair; the same pair of fields appears in the remuneration and
    /// payment items of S-1200 and S-1210.
    /// </summary>
    [XmlType(Namespace = Ns.V)] public class TIdeRubrica {
        public string codRubr;
        public string ideTabRubr;
        public string iniValid;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosRubrica {
        public string dscRubr;
        public string natRubr;
        /// <summary>
        /// tpRubr has no Specified flag and is always written; as an sbyte it ranges from -128 to
        /// 127.
        /// </summary>
        public sbyte tpRubr;
        /// <summary>
        /// The incidence codes are strings, so leading zeros in a code survive serialization.
        /// </summary>
        public string codIncCP;
        public string codIncIRRF;
        public string codIncFGTS;
        public string codIncSIND;
    }
}
