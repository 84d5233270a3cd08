// eSocial layout 2.5 (v02_05_00) classes of event S-1030, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1030
{
    /// <summary>
    /// Namespace of every S-1030 type here, distinct from the other events' namespaces.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTabCargo/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTabCargo evtTabCargo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabCargo {
        public TIdeCadastro ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTabCargoInfoCargo infoCargo;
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabCargoInfoCargo {
        /// <summary>
        /// Exactly one operation is written, its element named from Item's runtime type; a null
        /// Item writes no child under infoCargo.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabCargoInfoCargoInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabCargoInfoCargoAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabCargoInfoCargoExclusao))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabCargoInfoCargoInclusao {
        /// <summary>
        /// The element name ideCargo comes from this field name, not from the TideCargo class name.
        /// </summary>
        public TideCargo ideCargo;
        public TDadosCargo dadosCargo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabCargoInfoCargoAlteracao {
        public TideCargo ideCargo;
        public TDadosCargo dadosCargo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabCargoInfoCargoExclusao {
        public TideCargo ideCargo;
    }
    /// <summary>
    /// codCargo and iniValid together identify the job entry, and they are the only content an
    /// exclusao carries.
    /// </summary>
    [XmlType(Namespace = Ns.V)] public class TideCargo {
        public string codCargo;
        public string iniValid;
    }
    /// <summary>
    /// Both fields are strings and null ones are left out, so a dadosCargo with neither field set
    /// writes an empty element.
    /// </summary>
    [XmlType(Namespace = Ns.V)] public class TDadosCargo {
        public string nmCargo;
        public string codCBO;
    }
}
