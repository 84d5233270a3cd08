// eSocial layout 2.5 (v02_05_00) classes of event S-1210, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1210
{
    /// <summary>
    /// Namespace applied to every S-1210 class below.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtPgtos/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtPgtos evtPgtos;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtos {
        /// <summary>
        /// ideEvento uses the named type TIdeEveFopagMensal rather than an anonymous one; it has
        /// the same fields as the event identification in S-1200.
        /// </summary>
        public TIdeEveFopagMensal ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtPgtosIdeBenef ideBenef;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveFopagMensal {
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenef {
        public string cpfBenef;
        public eSocialEvtPgtosIdeBenefDeps deps;
        /// <summary>
        /// infoPgto repeats inline under ideBenef, one element per entry; each entry can carry
        /// detPgtoFl, detPgtoFer and detPgtoAnt lists, written inline in that order.
        /// </summary>
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgto> infoPgto;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefDeps {
        public decimal vrDedDep;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgto {
        /// <summary>
        /// dtPgto has no Specified flag, so if it is left unset the default DateTime is written as
        /// 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtPgto;
        public sbyte tpPgto;
        /// <summary>
        /// indResBr is a string, unlike tpPgto, so any text is written without a check.
        /// </summary>
        public string indResBr;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFl> detPgtoFl;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFer> detPgtoFer;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAnt> detPgtoAnt;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFl {
        public string perRef;
        public string ideDmDev;
        public string indPgtoTt;
        public decimal vrLiq;
        public string nrRecArq;
        /// <summary>
        /// retPgtoTot entries repeat inline after nrRecArq; each holds a rubric with an optional
        /// quantity and factor, plus its own penAlim list.
        /// </summary>
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFlRetPgtoTot> retPgtoTot;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFlRetPgtoTot {
        public string codRubr;
        public string ideTabRubr;
        public decimal qtdRubr;
        [XmlIgnore] public bool qtdRubrSpecified;
        public decimal fatorRubr;
        [XmlIgnore] public bool fatorRubrSpecified;
        public decimal vrRubr;
        /// <summary>
        /// penAlim repeats inline; a null list writes no pension entries.
        /// </summary>
        [XmlElement] public List<TPensaoAlim> penAlim;
    }
    [XmlType(Namespace = Ns.V)] public class TPensaoAlim {
        public string cpfBenef;
        [XmlElement(DataType = "date")] public DateTime dtNasctoBenef;
        /// <summary>
        /// dtNasctoBenef appears only when dtNasctoBenefSpecified is true; the other TPensaoAlim
        /// fields have no such flag.
        /// </summary>
        [XmlIgnore] public bool dtNasctoBenefSpecified;
        public string nmBenefic;
        public decimal vlrPensao;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFer {
        public string codCateg;
        public string matricula;
        [XmlElement(DataType = "date")] public DateTime dtIniGoz;
        /// <summary>
        /// qtDias is an sbyte and holds only -128 to 127.
        /// </summary>
        public sbyte qtDias;
        public decimal vrLiq;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer> detRubrFer;
    }
    /// <summary>
    /// This class has the same rubric shape as retPgtoTot but is a separate type, so entries cannot
    /// be moved between the two lists without copying.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer {
        public string codRubr;
        public string ideTabRubr;
        public decimal qtdRubr;
        [XmlIgnore] public bool qtdRubrSpecified;
        public decimal fatorRubr;
        [XmlIgnore] public bool fatorRubrSpecified;
        public decimal vrRubr;
        [XmlElement] public List<TPensaoAlim> penAlim;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAnt {
        public string codCateg;
        /// <summary>
        /// infoPgtoAnt repeats inline, and each entry pairs tpBcIRRF with vrBcIRRF.
        /// </summary>
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt> infoPgtoAnt;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt {
        public string tpBcIRRF;
        /// <summary>
        /// vrBcIRRF is always written; a decimal 0m goes out as 0.
        /// </summary>
        public decimal vrBcIRRF;
    }
}
