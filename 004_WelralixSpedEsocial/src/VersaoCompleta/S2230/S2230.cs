// eSocial layout 2.5 (v02_05_00) classes of event S-2230, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2230
{
    /// <summary>
    /// Holds one event as a tree of public fields that XmlSerializer writes to, and reads from, an
    /// XML document rooted at eSocial, with every element in the namespace held in Ns.V. A caller
    /// fills eSocial.evtAfastTemp and its child objects. The serializer writes each class's fields
    /// as child elements in declaration order, so moving a field changes the element order that a
    /// sequence-based schema checks. Null reference fields are left out of the output. Value-type
    /// fields such as sbyte, short and DateTime are always written, with their defaults when unset.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtAfastTemp/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtAfastTemp evtAfastTemp;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTemp {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtAfastTempIdeVinculo ideVinculo;
        public eSocialEvtAfastTempInfoAfastamento infoAfastamento;
        /// <summary>
        /// Id is written as an attribute of evtAfastTemp rather than as a child element. Its
        /// DataType marks it as an XML ID, which a schema requires to be a name unique within the
        /// document.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        public sbyte indRetif;
        public string nrRecibo;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTempIdeVinculo {
        public string cpfTrab;
        public string nisTrab;
        public string matricula;
        public string codCateg;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTempInfoAfastamento {
        public eSocialEvtAfastTempInfoAfastamentoIniAfastamento iniAfastamento;
        public eSocialEvtAfastTempInfoAfastamentoFimAfastamento fimAfastamento;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTempInfoAfastamentoIniAfastamento {
        /// <summary>
        /// DataType "date" writes only the date part, for example 2019-03-05. Because DateTime is a
        /// value type, an unset dtIniAfast is still written, as 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtIniAfast;
        public string codMotAfast;
        public string observacao;
        /// <summary>
        /// With XmlElement on a list, each entry becomes a repeated infoAtestado element directly
        /// under iniAfastamento, with no wrapper. A null or empty list writes none.
        /// </summary>
        [XmlElement] public List<eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestado> infoAtestado;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestado {
        public string codCID;
        public short qtdDiasAfast;
        public eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestadoEmitente emitente;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestadoEmitente {
        public string nmEmit;
        public sbyte ideOC;
        public string nrOc;
        public string ufOC;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAfastTempInfoAfastamentoFimAfastamento {
        [XmlElement(DataType = "date")] public DateTime dtTermAfast;
    }
}
