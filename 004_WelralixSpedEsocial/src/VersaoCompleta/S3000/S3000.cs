// eSocial layout 2.5 (v02_05_00) classes of event S-3000, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S3000
{
    /// <summary>
    /// Every XmlType and XmlRoot in this C# namespace points at this one constant, so every element
    /// of the exclusion event is written and read in this XML namespace, and changing the constant
    /// moves the whole tree at once.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtExclusao/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtExclusao evtExclusao;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtExclusao {
        public eSocialEvtExclusaoIdeEvento ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtExclusaoInfoExclusao infoExclusao;
        /// <summary>
        /// This field is written as the Id attribute of evtExclusao, not as a child element, and it
        /// is left out when the string is null.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtExclusaoIdeEvento {
        /// <summary>
        /// sbyte fields have no Specified companion, so tpAmb and procEmi are always written, as 0
        /// when never set.
        /// </summary>
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtExclusaoInfoExclusao {
        public string tpEvento;
        public string nrRecEvt;
        /// <summary>
        /// ideTrabalhador and ideFolhaPagto are written only when they are non-null, so either one,
        /// both or neither can appear after nrRecEvt.
        /// </summary>
        public eSocialEvtExclusaoInfoExclusaoIdeTrabalhador ideTrabalhador;
        public eSocialEvtExclusaoInfoExclusaoIdeFolhaPagto ideFolhaPagto;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtExclusaoInfoExclusaoIdeTrabalhador {
        public string cpfTrab;
        public string nisTrab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtExclusaoInfoExclusaoIdeFolhaPagto {
        /// <summary>
        /// The default 0 is not a member of TIndApuracao, so indApuracao must be set to Item1 or
        /// Item2 before serializing, or XmlSerializer rejects the value.
        /// </summary>
        public TIndApuracao indApuracao;
        public string perApur;
    }
    /// <summary>
    /// Because of XmlEnum, Item1 and Item2 travel as the text "1" and "2" rather than as the member
    /// names.
    /// </summary>
    [XmlType(Namespace = Ns.V)] public enum TIndApuracao { [XmlEnum("1")] Item1 = 1, [XmlEnum("2")] Item2 = 2 }
}
