// eSocial layout 2.5 (v02_05_00) classes of event S-1298, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1298
{
    /// <summary>
    /// Namespace of evtReabreEvPer. Same-named types in other event namespaces are separate C#
    /// types and cannot be assigned to these fields.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtReabreEvPer/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtReabreEvPer evtReabreEvPer;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtReabreEvPer {
        /// <summary>
        /// ideEvento and ideEmpregador serialize in declaration order, so reordering the fields
        /// reorders the XML elements. A null one is left out.
        /// </summary>
        public eSocialEvtReabreEvPerIdeEvento ideEvento;
        public TEmpregador ideEmpregador;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtReabreEvPerIdeEvento {
        public TIndApuracao indApuracao;
        /// <summary>
        /// perApur is written verbatim as text, and nothing here checks its format.
        /// </summary>
        public string perApur;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public enum TIndApuracao { [XmlEnum("1")] Item1 = 1, [XmlEnum("2")] Item2 = 2 }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
}
