// eSocial layout 2.5 (v02_05_00) classes of event S-1295, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1295
{
    /// <summary>
    /// Holds the evtTotConting namespace as a const so each attribute below can use it. Every type
    /// in this namespace must use it, or its elements land in a different XML namespace.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTotConting/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTotConting evtTotConting;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTotConting {
        public eSocialEvtTotContingIdeEvento ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTotContingIdeRespInf ideRespInf;
        /// <summary>
        /// Serialized as the Id attribute of the evtTotConting element, not as a child element. A
        /// null value leaves the attribute out.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTotContingIdeEvento {
        public TIndApuracao indApuracao;
        public string perApur;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    /// <summary>
    /// XmlEnum writes Item1 and Item2 as "1" and "2". An unset TIndApuracao is 0, which matches no
    /// member and fails serialization, so indApuracao must be set.
    /// </summary>
    [XmlType(Namespace = Ns.V)] public enum TIndApuracao { [XmlEnum("1")] Item1 = 1, [XmlEnum("2")] Item2 = 2 }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTotContingIdeRespInf {
        public string nmResp;
        public string cpfResp;
        public string telefone;
        public string email;
    }
}
