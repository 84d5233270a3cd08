// eSocial layout 2.5 (v02_05_00) classes of event S-2190, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2190
{
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtAdmPrelim/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtAdmPrelim evtAdmPrelim;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmPrelim {
        /// <summary>
        /// TIdeCadastro has no indRetif or perApur field, so neither appears in this event's
        /// ideEvento.
        /// </summary>
        public TIdeCadastro ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtAdmPrelimInfoRegPrelim infoRegPrelim;
        /// <summary>
        /// Id is written as an attribute of evtAdmPrelim, and a null value omits it.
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmPrelimInfoRegPrelim {
        /// <summary>
        /// cpfTrab is written as given, with no length or digit check here.
        /// </summary>
        public string cpfTrab;
        /// <summary>
        /// DataType "date" writes only the yyyy-MM-dd part and drops the time. Neither date has a
        /// Specified flag, so an unset one is written as 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        [XmlElement(DataType = "date")] public DateTime dtAdm;
    }
}
