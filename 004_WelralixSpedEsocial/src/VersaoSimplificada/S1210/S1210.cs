// S-1.3 layout classes of evtPgtos (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1210
{
    /// <summary>
    /// Every element of the payments event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtPgtos/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtPgtos evtPgtos; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtos
    {
        /// <summary>
        /// Children follow field order (ideEvento, ideEmpregador, ideBenef), and Id is an attribute
        /// of evtPgtos.
        /// </summary>
        public T_ideEvento_folha_mensal ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtPgtosIdeBenef ideBenef; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_folha_mensal
    {
        /// <summary>
        /// indRetif, tpAmb and procEmi are always written, while nrRecibo, perApur and verProc drop
        /// out when null.
        /// </summary>
        public sbyte indRetif; public string nrRecibo, perApur; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenef
    {
        /// <summary>
        /// infoPgto and infoIRComplem are flattened lists, written as repeated siblings after
        /// cpfBenef, all infoPgto entries before any infoIRComplem.
        /// </summary>
        public string cpfBenef; [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoPgto> infoPgto;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplem> infoIRComplem;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoPgto
    {
        /// <summary>
        /// dtPgto has no Specified flag, so it is always written as date-only text. tpPgto and
        /// vrLiq are likewise always present, even when 0.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtPgto; public sbyte tpPgto; public string perRef, ideDmDev;
        public decimal vrLiq;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplem
    {
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplemInfoDep> infoDep;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR> infoIRCR;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude> planSaude;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplemInfoDep
    {
        public string cpfDep; [XmlElement(DataType = "date")] public DateTime dtNascto;
        /// <summary>
        /// dtNascto and depIRRF are written only when their Specified flags are true, and nome,
        /// tpDep and descrDep drop out when null.
        /// </summary>
        [XmlIgnore] public bool dtNasctoSpecified; public string nome; public TS_depIRRF_IR depIRRF;
        [XmlIgnore] public bool depIRRFSpecified; public string tpDep, descrDep;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR
    {
        /// <summary>
        /// tpCR has no flag and is always written, as the XmlEnum text of NaoRetido when unset,
        /// because that member is the default 0.
        /// </summary>
        public TS_CR_IR tpCR; [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRDedDepen> dedDepen;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim> penAlim;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRDedDepen
    {
        public sbyte tpRend; public string cpfDep; public decimal vlrDedDep;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim
    {
        public sbyte tpRend; public string cpfDep; public decimal vlrDedPenAlim;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude
    {
        /// <summary>
        /// vlrSaudeTit is always written, and each infoDepSau entry then follows as a repeated
        /// sibling element.
        /// </summary>
        public string cnpjOper, regANS; public decimal vlrSaudeTit;
        [XmlElement] public List<eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaudeInfoDepSau> infoDepSau;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaudeInfoDepSau
    {
        public string cpfDep; public decimal vlrSaudeDep;
    }
    /// <summary>
    /// The XML text is the XmlEnum string, not the member name. A numeric value outside these three
    /// members makes serialization fail.
    /// </summary>
    public enum TS_CR_IR { [XmlEnum("056107")] NaoRetido, [XmlEnum("058806")] SemVinculo, [XmlEnum("356201")] PlanoPgto13 }
    /// <summary>
    /// There is a single member, so depIRRF either appears as S, when depIRRFSpecified is true, or
    /// not at all.
    /// </summary>
    public enum TS_depIRRF_IR { [XmlEnum("S")] Sim }
}
