// eSocial layout 2.5 (v02_05_00) classes of event S-2399, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2399
{
    /// <summary>
    /// Serializes one event with XmlSerializer. eSocial holds evtTSVTermino, whose infoTSVTermino
    /// carries dtTerm and verbasResc. verbasResc is a list of dmDev entries, each holding
    /// establishment blocks with detVerbas rows and optional infoSaudeColet, infoAgNocivo and
    /// infoSimples. Elements are in namespace Ns.V and follow field declaration order. Null
    /// references are dropped, and value-type fields are written unless a Specified flag gates
    /// them.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTSVTermino/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTSVTermino evtTSVTermino;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTermino {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTSVTerminoIdeTrabSemVinculo ideTrabSemVinculo;
        public eSocialEvtTSVTerminoInfoTSVTermino infoTSVTermino;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        public sbyte indRetif;
        /// <summary>
        /// nrRecibo is a string, so it is omitted when null. indRetif, tpAmb and procEmi are sbytes
        /// and are always written.
        /// </summary>
        public string nrRecibo;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoIdeTrabSemVinculo {
        public string cpfTrab;
        public string nisTrab;
        public string codCateg;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTermino {
        /// <summary>
        /// dtTerm is written date-only and is always present, as 0001-01-01 when unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtTerm;
        public string mtvDesligTSV;
        public sbyte pensAlim;
        public decimal vrAlim;
        /// <summary>
        /// vrAlim is written only when vrAlimSpecified is true, while pensAlim is always written,
        /// as 0 when unset.
        /// </summary>
        [XmlIgnore] public bool vrAlimSpecified;
        public eSocialEvtTSVTerminoInfoTSVTerminoVerbasResc verbasResc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasResc {
        /// <summary>
        /// Each dmDev entry is written as its own dmDev element directly under verbasResc. infoMV,
        /// written after them, is omitted when null.
        /// </summary>
        [XmlElement] public List<eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev> dmDev;
        public eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescInfoMV infoMV;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescInfoMV {
        public sbyte indMV;
        /// <summary>
        /// remunOutrEmpr entries are repeated elements with no wrapper. A null or empty list writes
        /// none, leaving infoMV with only indMV.
        /// </summary>
        [XmlElement] public List<TRemunOutrasEmpresas> remunOutrEmpr;
    }
    [XmlType(Namespace = Ns.V)] public class TRemunOutrasEmpresas {
        public sbyte tpInsc;
        public string nrInsc;
        public string codCateg;
        public decimal vlrRemunOE;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev {
        public string ideDmDev;
        /// <summary>
        /// ideEstabLot entries are repeated elements placed directly inside dmDev, with no wrapper
        /// element.
        /// </summary>
        [XmlElement] public List<eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot> ideEstabLot;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot {
        public sbyte tpInsc;
        public string nrInsc;
        public string codLotacao;
        [XmlElement] public List<eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas> detVerbas;
        /// <summary>
        /// Lacking XmlElement, infoSaudeColet gets a wrapper holding one detOper per entry. A null
        /// list omits the wrapper, and an empty one writes it empty.
        /// </summary>
        [XmlArrayItem("detOper", IsNullable = false)] public List<TSaudeColDetOper> infoSaudeColet;
        public eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotInfoAgNocivo infoAgNocivo;
        public eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotInfoSimples infoSimples;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas {
        public string codRubr;
        public string ideTabRubr;
        public decimal qtdRubr;
        /// <summary>
        /// qtdRubr appears only when qtdRubrSpecified is true. vrRubr is always written, as 0 when
        /// unset.
        /// </summary>
        [XmlIgnore] public bool qtdRubrSpecified;
        public decimal vrRubr;
    }
    [XmlType(Namespace = Ns.V)] public class TSaudeColDetOper {
        public string cnpjOper;
        public string regANS;
        public decimal vrPgTit;
        [XmlElement] public List<TSaudeColDetOperDetPlano> detPlano;
    }
    [XmlType(Namespace = Ns.V)] public class TSaudeColDetOperDetPlano {
        public string tpDep;
        public string cpfDep;
        public string nmDep;
        /// <summary>
        /// dtNascto is written date-only and is always present, as 0001-01-01 if unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        public decimal vlrPgDep;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotInfoAgNocivo {
        public sbyte grauExp;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotInfoSimples {
        public sbyte indSimples;
    }
}
