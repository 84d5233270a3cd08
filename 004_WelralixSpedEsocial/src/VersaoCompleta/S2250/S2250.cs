// eSocial layout 2.5 (v02_05_00) classes of event S-2250, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2250
{
    /// <summary>
    /// Models one event for XmlSerializer: eSocial wraps evtAvPrevio, whose fields become child
    /// elements in declaration order, all in namespace Ns.V. The payload element under infoAvPrevio
    /// is chosen from the runtime type of an object field. Null references are omitted, and
    /// value-type fields are always written.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtAvPrevio/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtAvPrevio evtAvPrevio;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAvPrevio {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public TIdeVinculoNisObrig ideVinculo;
        public eSocialEvtAvPrevioInfoAvPrevio infoAvPrevio;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        public sbyte indRetif;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeVinculoNisObrig {
        public string cpfTrab;
        public string nisTrab;
        public string matricula;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAvPrevioInfoAvPrevio {
        /// <summary>
        /// Item is written under the name detAvPrevio only when it holds an
        /// eSocialEvtAvPrevioInfoAvPrevioDetAvPrevio. A null Item omits the element, and any other
        /// runtime type makes serialization throw InvalidOperationException.
        /// </summary>
        [XmlElement("detAvPrevio", typeof(eSocialEvtAvPrevioInfoAvPrevioDetAvPrevio))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAvPrevioInfoAvPrevioDetAvPrevio {
        /// <summary>
        /// Both dates are written date-only and have no Specified flag, so an unset one appears as
        /// 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAvPrv;
        [XmlElement(DataType = "date")] public DateTime dtPrevDeslig;
        public sbyte tpAvPrevio;
    }
}
