// S-1.3 layout classes of evtDeslig (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2299
{
    /// <summary>
    /// The URI is the evtDeslig schema namespace. Every type here uses it, so all output elements
    /// share it.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtDeslig/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtDeslig evtDeslig; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDeslig
    {
        /// <summary>
        /// The serializer writes fields in the order they are declared. The field order in each
        /// class here is therefore the element order in the output, and moving a field changes the
        /// XML.
        /// </summary>
        public T_ideEvento_trab_indGuia ideEvento; public T_ideEmpregador ideEmpregador; public T_ideVinculo ideVinculo;
        public eSocialEvtDesligInfoDeslig infoDeslig; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab_indGuia
    {
        /// <summary>
        /// nrRecibo is left out of the output when null, as is every string here. The sbyte fields
        /// have no such option: they are always written, as 0 when unset.
        /// </summary>
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideVinculo { public string cpfTrab, matricula; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDesligInfoDeslig
    {
        public string mtvDeslig; [XmlElement(DataType = "date")] public DateTime dtDeslig;
        /// <summary>
        /// dtAvPrvSpecified controls whether the serializer writes dtAvPrv. The date is written
        /// only when the flag is true, and the flag starts false, so setting the date alone writes
        /// nothing.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAvPrv; [XmlIgnore] public bool dtAvPrvSpecified;
        /// <summary>
        /// indPagtoAPI has no Specified flag, so it is always written. When unset it holds the
        /// enum's first member and comes out as S.
        /// </summary>
        public TS_sim_nao indPagtoAPI; [XmlElement(DataType = "date")] public DateTime dtProjFimAPI;
        [XmlIgnore] public bool dtProjFimAPISpecified; public sbyte pensAlim; [XmlIgnore] public bool pensAlimSpecified;
        /// <summary>
        /// Each entry of infoInterm becomes its own infoInterm element, with no wrapping element. A
        /// null or empty list writes none.
        /// </summary>
        public decimal vrAlim; [XmlIgnore] public bool vrAlimSpecified; [XmlElement] public List<T_infoInterm> infoInterm;
        public eSocialEvtDesligInfoDesligSucessaoVinc sucessaoVinc; public eSocialEvtDesligInfoDesligVerbasResc verbasResc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoInterm { public sbyte dia; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDesligInfoDesligSucessaoVinc
    {
        public sbyte tpInsc; public string nrInsc;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDesligInfoDesligVerbasResc
    {
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDev> dmDev; public T_infoMV infoMV;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDesligInfoDesligVerbasRescDmDev
    {
        /// <summary>
        /// infoPerApur is written differently: one infoPerApur wrapper holds an ideEstabLot element
        /// per entry. infoPerAnt works the same way with ideADC items. A null list drops the
        /// wrapper.
        /// </summary>
        public string ideDmDev; [XmlArrayItem("ideEstabLot")] public List<T_ideEstabLot> infoPerApur;
        [XmlArrayItem("ideADC")] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC> infoPerAnt;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEstabLot
    {
        public sbyte tpInsc; public string nrInsc, codLotacao; [XmlElement] public List<T_detVerbas_descFolha> detVerbas;
        public T_infoAgNocivo infoAgNocivo; public T_infoSimples infoSimples;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_detVerbas_descFolha
    {
        /// <summary>
        /// qtdRubr is written only when qtdRubrSpecified is set, and indApurIR only when
        /// indApurIRSpecified is set. vrRubr is always written.
        /// </summary>
        public string codRubr, ideTabRubr; public decimal qtdRubr; [XmlIgnore] public bool qtdRubrSpecified;
        public decimal vrRubr; public sbyte indApurIR; [XmlIgnore] public bool indApurIRSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC
    {
        [XmlElement(DataType = "date")] public DateTime dtAcConv; public string tpAcConv, dsc;
        [XmlElement] public List<eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo> idePeriodo;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo
    {
        public string perRef; [XmlElement] public List<T_ideEstabLot_infoPerAnt> ideEstabLot;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEstabLot_infoPerAnt
    {
        public sbyte tpInsc; public string nrInsc, codLotacao; [XmlElement] public List<T_detVerbas> detVerbas;
        public T_infoAgNocivo infoAgNocivo; public T_infoSimples infoSimples;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_detVerbas
    {
        public string codRubr, ideTabRubr; public decimal qtdRubr; [XmlIgnore] public bool qtdRubrSpecified;
        /// <summary>
        /// fatorRubr follows the same flag rule. Having it is the only difference between this type
        /// and T_detVerbas_descFolha.
        /// </summary>
        public decimal fatorRubr; [XmlIgnore] public bool fatorRubrSpecified; public decimal vrRubr; public sbyte indApurIR;
        [XmlIgnore] public bool indApurIRSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoAgNocivo { public sbyte grauExp; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoSimples { public sbyte indSimples; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoMV
    {
        public sbyte indMV; [XmlElement] public List<T_infoMVRemunOutrEmpr> remunOutrEmpr;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoMVRemunOutrEmpr
    {
        /// <summary>
        /// vlrRemunOE is always written, as 0 when unset. Decimals are written with a dot as the
        /// separator whatever the culture.
        /// </summary>
        public sbyte tpInsc; public string nrInsc, codCateg; public decimal vlrRemunOE;
    }
    public enum TS_sim_nao { S, N }
}
