// eSocial layout 2.5 (v02_05_00) classes of event S-2298, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2298
{
    /// <summary>
    /// Describes one event for XmlSerializer: eSocial wraps evtReintegr, whose fields become child
    /// elements in declaration order in namespace Ns.V. Null references are left out, and
    /// value-type fields are always written. The enum used for the indicator in TIdeEveTrab limits
    /// which values can be written.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtReintegr/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtReintegr evtReintegr;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtReintegr {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public TIdeVinculoNisObrig ideVinculo;
        public eSocialEvtReintegrInfoReintegr infoReintegr;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        /// <summary>
        /// TIndRetificacao has a single member, Normal, written as "1". The field's default is 0,
        /// which is not a member, so it must be set to Normal before serializing or XmlSerializer
        /// throws InvalidOperationException.
        /// </summary>
        public TIndRetificacao indRetif;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public enum TIndRetificacao { [XmlEnum("1")] Normal = 1 }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeVinculoNisObrig {
        public string cpfTrab;
        public string nisTrab;
        public string matricula;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtReintegrInfoReintegr {
        public sbyte tpReint;
        /// <summary>
        /// dtEfetRetorno and dtEfeito are written date-only and have no Specified flag, so both
        /// always appear, as 0001-01-01 when unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtEfetRetorno;
        [XmlElement(DataType = "date")] public DateTime dtEfeito;
        public string indPagtoJuizo;
    }
}
