// S-1.3 layout classes of evtMonit (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2220
{
    /// <summary>
    /// All types of this event share this namespace, so the whole monitoring tree serializes under
    /// one XML namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtMonit/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtMonit evtMonit; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtMonit
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador; public T_ideVinculo_sst ideVinculo;
        public eSocialEvtMonitExMedOcup exMedOcup; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideVinculo_sst { public string cpfTrab, matricula; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtMonitExMedOcup
    {
        public sbyte tpExameOcup; public eSocialEvtMonitExMedOcupAso aso;
        public eSocialEvtMonitExMedOcupRespMonit respMonit;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtMonitExMedOcupAso
    {
        /// <summary>
        /// dtAso is always written. resAso appears only when resAsoSpecified is true.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAso; public sbyte resAso; [XmlIgnore] public bool resAsoSpecified;
        /// <summary>
        /// Each exam becomes a sibling exame element, in list order, before medico, and an empty or
        /// null list writes none.
        /// </summary>
        [XmlElement] public List<eSocialEvtMonitExMedOcupAsoExame> exame; public eSocialEvtMonitExMedOcupAsoMedico medico;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtMonitExMedOcupAsoExame
    {
        [XmlElement(DataType = "date")] public DateTime dtExm; public string procRealizado, obsProc; public sbyte ordExame;
        /// <summary>
        /// ordExame and indResult are each emitted only under their own flag. dtExm is always
        /// written.
        /// </summary>
        [XmlIgnore] public bool ordExameSpecified; public sbyte indResult; [XmlIgnore] public bool indResultSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtMonitExMedOcupAsoMedico
    {
        /// <summary>
        /// The examining doctor's ufCRM is guarded by ufCRMSpecified.
        /// </summary>
        public string nmMed, nrCRM; public TS_uf ufCRM; [XmlIgnore] public bool ufCRMSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtMonitExMedOcupRespMonit
    {
        /// <summary>
        /// respMonit's ufCRM has no flag, so it is always written and comes out as AC when unset.
        /// </summary>
        public string cpfResp, nmResp, nrCRM; public TS_uf ufCRM;
    }
    public enum TS_uf
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
}
