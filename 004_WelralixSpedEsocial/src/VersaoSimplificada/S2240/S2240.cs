// S-1.3 layout classes of evtExpRisco (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2240
{
    /// <summary>
    /// Every type of this event uses this namespace, so the whole exposure tree serializes in one
    /// XML namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtExpRisco/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtExpRisco evtExpRisco; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRisco
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador; public T_ideVinculo_sst ideVinculo;
        public eSocialEvtExpRiscoInfoExpRisco infoExpRisco; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideVinculo_sst { public string cpfTrab, matricula; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRisco
    {
        [XmlElement(DataType = "date")] public DateTime dtIniCondicao;
        /// <summary>
        /// The lists infoAmb, agNoc and respReg each write repeated siblings with no wrapper. They
        /// appear in declaration order around infoAtiv and before obs.
        /// </summary>
        [XmlElement] public List<eSocialEvtExpRiscoInfoExpRiscoInfoAmb> infoAmb;
        public eSocialEvtExpRiscoInfoExpRiscoInfoAtiv infoAtiv;
        [XmlElement] public List<eSocialEvtExpRiscoInfoExpRiscoAgNoc> agNoc;
        [XmlElement] public List<eSocialEvtExpRiscoInfoExpRiscoRespReg> respReg;
        public eSocialEvtExpRiscoInfoExpRiscoObs obs;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoInfoAmb
    {
        /// <summary>
        /// localAmb and tpInsc have no flags, so each infoAmb always writes both, as 0 when unset.
        /// </summary>
        public sbyte localAmb; public string dscSetor; public sbyte tpInsc; public string nrInsc;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoInfoAtiv { public string dscAtivDes; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoAgNoc
    {
        public string codAgNoc, dscAgNoc; public sbyte tpAval; [XmlIgnore] public bool tpAvalSpecified;
        /// <summary>
        /// tpAval, intConc, limTol and unMed each appear only under their own Specified flag. For
        /// example, setting intConc = 12.5m without intConcSpecified writes no intConc.
        /// </summary>
        public decimal intConc; [XmlIgnore] public bool intConcSpecified; public decimal limTol;
        [XmlIgnore] public bool limTolSpecified; public sbyte unMed; [XmlIgnore] public bool unMedSpecified;
        public string tecMedicao; public eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpi epcEpi;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpi
    {
        /// <summary>
        /// utilizEPC and utilizEPI are always written. eficEpc and eficEpi follow their flags.
        /// </summary>
        public sbyte utilizEPC; public TS_sim_nao eficEpc; [XmlIgnore] public bool eficEpcSpecified; public sbyte utilizEPI;
        public TS_sim_nao eficEpi; [XmlIgnore] public bool eficEpiSpecified;
        /// <summary>
        /// Each epi item is written as a separate epi element holding docAval.
        /// </summary>
        [XmlElement] public List<eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpi> epi;
        public eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpiCompl epiCompl;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpi { public string docAval; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpiCompl
    {
        /// <summary>
        /// All six flags are always written once epiCompl is non-null, and any unset one comes out
        /// as S.
        /// </summary>
        public TS_sim_nao medProtecao, condFuncto, usoInint, przValid, periodicTroca, higienizacao;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoRespReg
    {
        public string cpfResp; public sbyte ideOC; [XmlIgnore] public bool ideOCSpecified; public string dscOC, nrOC;
        /// <summary>
        /// ideOC and ufOC are each guarded. cpfResp, dscOC and nrOC are omitted while null.
        /// </summary>
        public TS_uf ufOC; [XmlIgnore] public bool ufOCSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExpRiscoInfoExpRiscoObs { public string obsCompl; }
    /// <summary>
    /// Members are written by name, and an unset value is S.
    /// </summary>
    public enum TS_sim_nao { S, N }
    public enum TS_uf
    {
        /// <summary>
        /// Members are written by name, and an unset value is AC.
        /// </summary>
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
}
