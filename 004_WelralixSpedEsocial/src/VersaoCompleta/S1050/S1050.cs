// eSocial layout 2.5 (v02_05_00) classes of event S-1050, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1050
{
    /// <summary>
    /// Namespace shared by every S-1050 class below.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTabHorTur/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTabHorTur evtTabHorTur;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabHorTur {
        public TIdeCadastro ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTabHorTurInfoHorContratual infoHorContratual;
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabHorTurInfoHorContratual {
        /// <summary>
        /// The runtime type of Item selects inclusao, alteracao or exclusao; a value of any other
        /// type fails at serialization.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabHorTurInfoHorContratualInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabHorTurInfoHorContratualAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabHorTurInfoHorContratualExclusao))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabHorTurInfoHorContratualInclusao {
        public TIdeHorContratual ideHorContratual;
        public TDadosHorContratual dadosHorContratual;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabHorTurInfoHorContratualAlteracao {
        public TIdeHorContratual ideHorContratual;
        public TDadosHorContratual dadosHorContratual;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabHorTurInfoHorContratualExclusao {
        /// <summary>
        /// The exclusion carries only the identifier, so no dadosHorContratual is written for it.
        /// </summary>
        public TIdeHorContratual ideHorContratual;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeHorContratual {
        public string codHorContrat;
        public string iniValid;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosHorContratual {
        /// <summary>
        /// Times and durations are plain strings, written exactly as given with no time parsing.
        /// </summary>
        public string hrEntr;
        public string hrSaida;
        public string durJornada;
        public string perHorFlexivel;
        /// <summary>
        /// One horarioIntervalo element per list entry, placed directly under dadosHorContratual; a
        /// null or empty list writes none.
        /// </summary>
        [XmlElement] public List<TDadosHorContratualHorarioIntervalo> horarioIntervalo;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosHorContratualHorarioIntervalo {
        /// <summary>
        /// tpInterv is always written, while null strings among the duration, start and end are
        /// dropped.
        /// </summary>
        public sbyte tpInterv;
        public string durInterv;
        public string iniInterv;
        public string termInterv;
    }
}
