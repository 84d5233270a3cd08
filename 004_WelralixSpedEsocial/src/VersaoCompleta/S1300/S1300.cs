// eSocial layout 2.5 (v02_05_00) classes of event S-1300, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1300
{
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtContrSindPatr/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtContrSindPatr evtContrSindPatr;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtContrSindPatr {
        public eSocialEvtContrSindPatrIdeEvento ideEvento;
        public TEmpregador ideEmpregador;
        /// <summary>
        /// [XmlElement] flattens the list: each item becomes a sibling contribSind element directly
        /// under evtContrSindPatr, with no wrapper. A null or empty list writes none.
        /// </summary>
        [XmlElement] public List<eSocialEvtContrSindPatrContribSind> contribSind;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtContrSindPatrIdeEvento {
        /// <summary>
        /// Only Normal ("1") is defined and an unset field is 0, so indRetif must be assigned
        /// Normal or serialization fails.
        /// </summary>
        public eSocialEvtContrSindPatrIdeEventoIndRetif indRetif;
        public TIndApuracao indApuracao;
        public string perApur;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public enum eSocialEvtContrSindPatrIdeEventoIndRetif { [XmlEnum("1")] Normal = 1 }
    [XmlType(Namespace = Ns.V)] public enum TIndApuracao { [XmlEnum("1")] Item1 = 1, [XmlEnum("2")] Item2 = 2 }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtContrSindPatrContribSind {
        public string cnpjSindic;
        /// <summary>
        /// The same rule applies here. ContribuicaoSindicalCompulsoria is the only member and the
        /// default 0 is undefined, so it must be assigned.
        /// </summary>
        public eSocialEvtContrSindPatrContribSindTpContribSind tpContribSind;
        /// <summary>
        /// Always written, because a decimal cannot be null. For example, 150.75m serializes as
        /// 150.75 with a dot, whatever the current culture.
        /// </summary>
        public decimal vlrContribSind;
    }
    [XmlType(Namespace = Ns.V)] public enum eSocialEvtContrSindPatrContribSindTpContribSind { [XmlEnum("1")] ContribuicaoSindicalCompulsoria = 1 }
}
