// eSocial layout 2.5 (v02_05_00) classes of event S-1200, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1200
{
    /// <summary>
    /// Namespace shared by every S-1200 class below.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtRemun/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtRemun evtRemun;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemun {
        public eSocialEvtRemunIdeEvento ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtRemunIdeTrabalhador ideTrabalhador;
        /// <summary>
        /// One dmDev element per list entry, written inline after ideTrabalhador because field
        /// order sets element order; a null list writes none.
        /// </summary>
        [XmlElement] public List<eSocialEvtRemunDmDev> dmDev;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunIdeEvento {
        /// <summary>
        /// indRetif is a plain sbyte, so IndiceRetificacao's values 1 and 2 fit when cast; nrRecibo
        /// is dropped when it is null.
        /// </summary>
        public sbyte indRetif;
        public string nrRecibo;
        public sbyte indApuracao;
        public string perApur;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunIdeTrabalhador {
        public string cpfTrab;
        public string nisTrab;
        public eSocialEvtRemunIdeTrabalhadorInfoMV infoMV;
        /// <summary>
        /// infoMV and infoInterm are omitted when null; when present, indMV and qtdDiasInterm are
        /// always written.
        /// </summary>
        public eSocialEvtRemunIdeTrabalhadorInfoInterm infoInterm;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunIdeTrabalhadorInfoMV {
        public sbyte indMV;
        [XmlElement] public List<TRemunOutrasEmpresas> remunOutrEmpr;
    }
    [XmlType(Namespace = Ns.V)] public class TRemunOutrasEmpresas {
        public sbyte tpInsc;
        public string nrInsc;
        public string codCateg;
        /// <summary>
        /// Decimals are written in invariant culture with their own scale: 2500.00m is written as
        /// 2500.00 and 2500m as 2500.
        /// </summary>
        public decimal vlrRemunOE;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunIdeTrabalhadorInfoInterm {
        public sbyte qtdDiasInterm;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDev {
        public string ideDmDev;
        public string codCateg;
        /// <summary>
        /// XmlArrayItem makes infoPerApur a wrapper element holding ideEstabLot children; a null
        /// list omits the wrapper, but an empty list writes an empty infoPerApur.
        /// </summary>
        [XmlArrayItem("ideEstabLot", IsNullable = false)] public List<eSocialEvtRemunDmDevIdeEstabLot> infoPerApur;
        /// <summary>
        /// The same wrapper rule applies to infoPerAnt with ideADC children, so only a null list
        /// avoids writing an empty infoPerAnt element.
        /// </summary>
        [XmlArrayItem("ideADC", IsNullable = false)] public List<eSocialEvtRemunDmDevIdeADC> infoPerAnt;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeEstabLot {
        public sbyte tpInsc;
        public string nrInsc;
        public string codLotacao;
        /// <summary>
        /// remunPerApur repeats inline under each ideEstabLot, with no wrapper.
        /// </summary>
        [XmlElement] public List<eSocialEvtRemunDmDevIdeEstabLotRemunPerApur> remunPerApur;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeEstabLotRemunPerApur {
        public string matricula;
        public sbyte indSimples;
        /// <summary>
        /// indSimples is written only when indSimplesSpecified is true.
        /// </summary>
        [XmlIgnore] public bool indSimplesSpecified;
        [XmlElement] public List<TItemRemuneracao> itensRemun;
        /// <summary>
        /// infoSaudeColet is a wrapper holding detOper items, unlike itensRemun just above, which
        /// repeats inline without one.
        /// </summary>
        [XmlArrayItem("detOper", IsNullable = false)] public List<TSaudeColDetOper> infoSaudeColet;
        public eSocialEvtRemunDmDevIdeEstabLotRemunPerApurInfoAgNocivo infoAgNocivo;
    }
    [XmlType(Namespace = Ns.V)] public class TItemRemuneracao {
        public string codRubr;
        public string ideTabRubr;
        public decimal qtdRubr;
        /// <summary>
        /// qtdRubr and fatorRubr each need their Specified flag set to appear; vrRubr has no flag
        /// and is always written, as 0 if unset.
        /// </summary>
        [XmlIgnore] public bool qtdRubrSpecified;
        public decimal fatorRubr;
        [XmlIgnore] public bool fatorRubrSpecified;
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
        /// Written as a date only, so a value of 1990-05-10T15:00 goes out as 1990-05-10.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        public decimal vlrPgDep;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeEstabLotRemunPerApurInfoAgNocivo {
        public sbyte grauExp;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeADC {
        [XmlElement(DataType = "date")] public DateTime dtAcConv;
        /// <summary>
        /// dtAcConv is written only when dtAcConvSpecified is true; dtEfAcConv below follows the
        /// same rule with its own flag.
        /// </summary>
        [XmlIgnore] public bool dtAcConvSpecified;
        public string tpAcConv;
        public string compAcConv;
        [XmlElement(DataType = "date")] public DateTime dtEfAcConv;
        [XmlIgnore] public bool dtEfAcConvSpecified;
        public string dsc;
        public string remunSuc;
        /// <summary>
        /// idePeriodo repeats inline; each entry holds perRef and its own inline ideEstabLot list,
        /// which nests down to remunPerAnt.
        /// </summary>
        [XmlElement] public List<eSocialEvtRemunDmDevIdeADCIdePeriodo> idePeriodo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeADCIdePeriodo {
        public string perRef;
        [XmlElement] public List<eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot> ideEstabLot;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot {
        public sbyte tpInsc;
        public string nrInsc;
        public string codLotacao;
        [XmlElement] public List<eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt> remunPerAnt;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt {
        public string matricula;
        public sbyte indSimples;
        [XmlIgnore] public bool indSimplesSpecified;
        [XmlElement] public List<TItemRemuneracao> itensRemun;
        public eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAntInfoAgNocivo infoAgNocivo;
    }
    /// <summary>
    /// This type is distinct from the current-period infoAgNocivo type, although both hold only
    /// grauExp, so instances cannot be shared between the two branches.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAntInfoAgNocivo {
        public sbyte grauExp;
    }
}
