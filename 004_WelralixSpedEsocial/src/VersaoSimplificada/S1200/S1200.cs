// S-1.3 layout classes of evtRemun (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1200
{
    /// <summary>
    /// Every element of the remuneration event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtRemun/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtRemun evtRemun; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemun
    {
        public T_ideEvento_folha ideEvento; public T_ideEmpregador ideEmpregador;
        /// <summary>
        /// XmlElement on the List flattens dmDev into repeated dmDev elements directly under
        /// evtRemun, after ideTrabalhador, and a null or empty list writes none.
        /// </summary>
        public eSocialEvtRemunIdeTrabalhador ideTrabalhador; [XmlElement] public List<eSocialEvtRemunDmDev> dmDev;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_folha
    {
        /// <summary>
        /// The field order fixes the element order inside ideEvento. The value-type fields
        /// indRetif, indApuracao, tpAmb and procEmi are always written, while nrRecibo and perApur
        /// drop out when null.
        /// </summary>
        public sbyte indRetif; public string nrRecibo; public sbyte indApuracao; public string perApur;
        public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunIdeTrabalhador
    {
        public string cpfTrab; public eSocialEvtRemunIdeTrabalhadorInfoMV infoMV;
        /// <summary>
        /// The flattened infoInterm list writes one infoInterm element per entry after infoMV, each
        /// with its dia.
        /// </summary>
        [XmlElement] public List<T_infoInterm> infoInterm;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunIdeTrabalhadorInfoMV
    {
        /// <summary>
        /// indMV is always written, and the remunOutrEmpr entries follow as repeated sibling
        /// elements with no wrapper.
        /// </summary>
        public sbyte indMV; [XmlElement] public List<eSocialEvtRemunIdeTrabalhadorInfoMVRemunOutrEmpr> remunOutrEmpr;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunIdeTrabalhadorInfoMVRemunOutrEmpr
    {
        public sbyte tpInsc; public string nrInsc, codCateg; public decimal vlrRemunOE;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoInterm { public sbyte dia; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDev
    {
        public string ideDmDev, codCateg;
        /// <summary>
        /// XmlArrayItem without XmlElement gives a wrapper: infoPerApur becomes one infoPerApur
        /// element holding an ideEstabLot child per list entry. A null list omits the wrapper, and
        /// leaving infoPerAnt null likewise drops its wrapper and the ideADC items.
        /// </summary>
        [XmlArrayItem("ideEstabLot")] public List<eSocialEvtRemunDmDevIdeEstabLot> infoPerApur;
        [XmlArrayItem("ideADC")] public List<eSocialEvtRemunDmDevIdeADC> infoPerAnt;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDevIdeEstabLot
    {
        public sbyte tpInsc; public string nrInsc, codLotacao;
        [XmlElement] public List<eSocialEvtRemunDmDevIdeEstabLotRemunPerApur> remunPerApur;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDevIdeEstabLotRemunPerApur
    {
        /// <summary>
        /// indSimples is written only when indSimplesSpecified is true, and infoAgNocivo is written
        /// only when non-null.
        /// </summary>
        public string matricula; public sbyte indSimples; [XmlIgnore] public bool indSimplesSpecified;
        [XmlElement] public List<T_itensRemun_descFolha> itensRemun; public T_infoAgNocivo infoAgNocivo;
    }
    /// <summary>
    /// This shape matches T_itensRemun field for field, but it is a separate class used only under
    /// remunPerApur, while T_itensRemun is used under remunPerAnt, so items of one list cannot be
    /// placed in the other.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_itensRemun_descFolha
    {
        /// <summary>
        /// qtdRubr, fatorRubr and indApurIR appear only when their Specified flags are true, while
        /// vrRubr has no flag and is always written, as 0 if unset.
        /// </summary>
        public string codRubr, ideTabRubr; public decimal qtdRubr; [XmlIgnore] public bool qtdRubrSpecified;
        public decimal fatorRubr; [XmlIgnore] public bool fatorRubrSpecified; public decimal vrRubr; public sbyte indApurIR;
        [XmlIgnore] public bool indApurIRSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoAgNocivo { public sbyte grauExp; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDevIdeADC
    {
        /// <summary>
        /// dtAcConv is written as date-only text, and only when dtAcConvSpecified is true. tpAcConv
        /// and remunSuc have no flags and are always written, as A and S when left at their
        /// defaults.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAcConv; [XmlIgnore] public bool dtAcConvSpecified;
        public TS_tpAcConv tpAcConv; public string dsc; public TS_sim_nao remunSuc;
        [XmlElement] public List<eSocialEvtRemunDmDevIdeADCIdePeriodo> idePeriodo;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDevIdeADCIdePeriodo
    {
        /// <summary>
        /// perRef is followed by one ideEstabLot element per list entry, with no wrapper.
        /// </summary>
        public string perRef; [XmlElement] public List<eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot> ideEstabLot;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot
    {
        public sbyte tpInsc; public string nrInsc, codLotacao;
        [XmlElement] public List<eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt> remunPerAnt;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt
    {
        public string matricula; public sbyte indSimples; [XmlIgnore] public bool indSimplesSpecified;
        [XmlElement] public List<T_itensRemun> itensRemun; public T_infoAgNocivo infoAgNocivo;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_itensRemun
    {
        /// <summary>
        /// Each item under remunPerAnt follows the same Specified rules as under remunPerApur.
        /// </summary>
        public string codRubr, ideTabRubr; public decimal qtdRubr; [XmlIgnore] public bool qtdRubrSpecified;
        public decimal fatorRubr; [XmlIgnore] public bool fatorRubrSpecified; public decimal vrRubr; public sbyte indApurIR;
        [XmlIgnore] public bool indApurIRSpecified;
    }
    /// <summary>
    /// XmlEnum maps Sim to S and Nao to N, and Sim is the default value 0, so an unset field
    /// serializes as S.
    /// </summary>
    public enum TS_sim_nao { [XmlEnum("S")] Sim, [XmlEnum("N")] Nao }
    /// <summary>
    /// With no XmlEnum, the member names themselves are the XML text, so A through F are written
    /// as-is.
    /// </summary>
    public enum TS_tpAcConv { A, B, C, D, E, F }
    public enum InYesNo { No, Yes }
}
