// eSocial layout 2.5 (v02_05_00) classes of event S-2299, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2299
{
    /// <summary>
    /// Maps one event to XML through XmlSerializer. eSocial holds evtDeslig, which nests the
    /// identification blocks and infoDeslig. Under infoDeslig, verbasResc branches into dmDev
    /// entries; each holds establishment blocks under infoPerApur and, under infoPerAnt, ideADC
    /// entries with per-period lists of a similar shape down to detVerbas rows. All elements use
    /// namespace Ns.V and follow field declaration order. Optional value-type fields are paired
    /// with an XmlIgnore bool carrying the Specified suffix: XmlSerializer checks it before writing
    /// the field and sets it on reading when the element is present. Value fields without such a
    /// flag are always written.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtDeslig/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtDeslig evtDeslig;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDeslig {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public TIdeVinculoNisObrig ideVinculo;
        public eSocialEvtDesligInfoDeslig infoDeslig;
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
    [XmlType(Namespace = Ns.V)] public class TIdeVinculoNisObrig {
        public string cpfTrab;
        public string nisTrab;
        public string matricula;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDeslig {
        public string mtvDeslig;
        [XmlElement(DataType = "date")] public DateTime dtDeslig;
        public string indPagtoAPI;
        [XmlElement(DataType = "date")] public DateTime dtProjFimAPI;
        /// <summary>
        /// dtProjFimAPI is written only when dtProjFimAPISpecified is true. Leaving the flag false
        /// drops the element even if a date was assigned, and reading a document sets the flag to
        /// true when dtProjFimAPI appears.
        /// </summary>
        [XmlIgnore] public bool dtProjFimAPISpecified;
        public sbyte pensAlim;
        public decimal vrAlim;
        /// <summary>
        /// vrAlim follows the same rule through vrAlimSpecified, so a value of 0 can be sent
        /// deliberately by setting the flag. pensAlim has no flag and is always written, as 0 when
        /// unset.
        /// </summary>
        [XmlIgnore] public bool vrAlimSpecified;
        public string nrCertObito;
        public sbyte indCumprParc;
        public sbyte qtdDiasInterm;
        /// <summary>
        /// qtdDiasInterm is an sbyte, so it holds -128 to 127, and it is written only when
        /// qtdDiasIntermSpecified is true.
        /// </summary>
        [XmlIgnore] public bool qtdDiasIntermSpecified;
        public eSocialEvtDesligInfoDesligSucessaoVinc sucessaoVinc;
        public eSocialEvtDesligInfoDesligVerbasResc verbasResc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligSucessaoVinc {
        public sbyte tpInscSuc;
        public string cnpjSucessora;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasResc {
        /// <summary>
        /// Each dmDev entry becomes its own dmDev element directly inside verbasResc, with no
        /// wrapper. A null or empty list writes none.
        /// </summary>
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDev> dmDev;
        public eSocialEvtDesligInfoDesligVerbasRescInfoMV infoMV;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescInfoMV {
        public sbyte indMV;
        [XmlElement] public List<TRemunOutrasEmpresas> remunOutrEmpr;
    }
    [XmlType(Namespace = Ns.V)] public class TRemunOutrasEmpresas {
        public sbyte tpInsc;
        public string nrInsc;
        public string codCateg;
        public decimal vlrRemunOE;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDev {
        public string ideDmDev;
        /// <summary>
        /// Without XmlElement, these two lists get a wrapper: infoPerApur contains one ideEstabLot
        /// element per entry, and infoPerAnt one ideADC per entry. A null list omits the wrapper,
        /// while an empty but non-null list writes an empty wrapper element.
        /// </summary>
        [XmlArrayItem("ideEstabLot", IsNullable = false)] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLot> infoPerApur;
        [XmlArrayItem("ideADC", IsNullable = false)] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC> infoPerAnt;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLot {
        public sbyte tpInsc;
        public string nrInsc;
        public string codLotacao;
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotDetVerbas> detVerbas;
        /// <summary>
        /// infoSaudeColet is likewise a wrapper holding one detOper element per TSaudeColDetOper.
        /// An empty, non-null list still emits an empty infoSaudeColet.
        /// </summary>
        [XmlArrayItem("detOper", IsNullable = false)] public List<TSaudeColDetOper> infoSaudeColet;
        public eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotInfoAgNocivo infoAgNocivo;
        public eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotInfoSimples infoSimples;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotDetVerbas {
        public string codRubr;
        public string ideTabRubr;
        public decimal qtdRubr;
        /// <summary>
        /// qtdRubr is written only when qtdRubrSpecified is true. vrRubr has no flag and always
        /// appears.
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
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        public decimal vlrPgDep;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotInfoAgNocivo {
        public sbyte grauExp;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotInfoSimples {
        public sbyte indSimples;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC {
        /// <summary>
        /// dtAcConv and dtEfAcConv are written date-only and have no Specified flag, so an unset
        /// one appears as 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAcConv;
        public string tpAcConv;
        public string compAcConv;
        [XmlElement(DataType = "date")] public DateTime dtEfAcConv;
        public string dsc;
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo> idePeriodo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo {
        public string perRef;
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLot> ideEstabLot;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLot {
        public sbyte tpInsc;
        public string nrInsc;
        public string codLotacao;
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotDetVerbas> detVerbas;
        public eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotInfoAgNocivo infoAgNocivo;
        public eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotInfoSimples infoSimples;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotDetVerbas {
        public string codRubr;
        public string ideTabRubr;
        public decimal qtdRubr;
        [XmlIgnore] public bool qtdRubrSpecified;
        public decimal fatorRubr;
        /// <summary>
        /// fatorRubr is gated by fatorRubrSpecified. For example, fatorRubr = 1.5 with the flag
        /// left false writes no fatorRubr element at all.
        /// </summary>
        [XmlIgnore] public bool fatorRubrSpecified;
        public decimal vrRubr;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotInfoAgNocivo {
        public sbyte grauExp;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotInfoSimples {
        public sbyte indSimples;
    }
}
