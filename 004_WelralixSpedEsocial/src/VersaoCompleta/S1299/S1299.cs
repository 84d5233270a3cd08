// eSocial layout 2.5 (v02_05_00) classes of event S-1299, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1299
{
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtFechaEvPer/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtFechaEvPer evtFechaEvPer;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtFechaEvPer {
        public eSocialEvtFechaEvPerIdeEvento ideEvento;
        public TEmpregador ideEmpregador;
        /// <summary>
        /// The blocks are written in this field order, and any block left null is omitted rather
        /// than written empty.
        /// </summary>
        public eSocialEvtFechaEvPerIdeRespInf ideRespInf;
        public eSocialEvtFechaEvPerInfoFech infoFech;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtFechaEvPerIdeEvento {
        /// <summary>
        /// indApuracao defaults to 0, which no TIndApuracao member carries. It must be set to Item1
        /// or Item2, written as "1" or "2", before serializing.
        /// </summary>
        public TIndApuracao indApuracao;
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtFechaEvPerIdeRespInf {
        /// <summary>
        /// Each null contact string is omitted. Each non-null one is written as-is, and an empty
        /// string becomes an empty element.
        /// </summary>
        public string nmResp;
        public string cpfResp;
        public string telefone;
        public string email;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtFechaEvPerInfoFech {
        /// <summary>
        /// All seven infoFech values are strings, so XmlSerializer writes them exactly as assigned
        /// and skips any left null. No enum restricts their values here.
        /// </summary>
        public string evtRemun;
        public string evtPgtos;
        public string evtAqProd;
        public string evtComProd;
        public string evtContratAvNP;
        public string evtInfoComplPer;
        public string compSemMovto;
    }
}
