// S-1.3 layout classes of evtCAT (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2210
{
    /// <summary>
    /// All types of this event point at this constant, so the whole accident report is written in a
    /// single XML namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtCAT/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtCAT evtCAT; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCAT
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador; public T_ideVinculo_sst ideVinculo;
        public eSocialEvtCATCat cat; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        /// <summary>
        /// This T_ideEvento_trab includes nrRecibo, which is dropped while null. The sbyte values
        /// are always written.
        /// </summary>
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideVinculo_sst { public string cpfTrab, matricula; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCat
    {
        /// <summary>
        /// dtAcid and tpAcid are always emitted. hrAcid and hrsTrabAntesAcid are strings, written
        /// as given and omitted while null.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAcid; public sbyte tpAcid; public string hrAcid, hrsTrabAntesAcid;
        public sbyte tpCat; public TS_sim_nao indCatObito; [XmlElement(DataType = "date")] public DateTime dtObito;
        /// <summary>
        /// dtObito appears only when dtObitoSpecified is true. indCatObito and indComunPolicia are
        /// always written, and each defaults to S.
        /// </summary>
        [XmlIgnore] public bool dtObitoSpecified; public TS_sim_nao indComunPolicia; public string codSitGeradora;
        public sbyte iniciatCAT; public string obsCAT; [XmlElement(DataType = "date")] public DateTime ultDiaTrab;
        /// <summary>
        /// ultDiaTrab and houveAfast each depend on their own Specified flag, so they may appear
        /// independently of each other.
        /// </summary>
        [XmlIgnore] public bool ultDiaTrabSpecified; public TS_sim_nao houveAfast;
        [XmlIgnore] public bool houveAfastSpecified; public eSocialEvtCATCatLocalAcidente localAcidente;
        public eSocialEvtCATCatParteAtingida parteAtingida; public eSocialEvtCATCatAgenteCausador agenteCausador;
        public eSocialEvtCATCatAtestado atestado;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCatLocalAcidente
    {
        public sbyte tpLocal; public string dscLocal, tpLograd, dscLograd, nrLograd, complemento, bairro, cep, codMunic;
        /// <summary>
        /// uf is written only while ufSpecified is true, and otherwise its AC default stays out.
        /// pais and codPostal are strings dropped while null.
        /// </summary>
        public TS_uf uf; [XmlIgnore] public bool ufSpecified; public string pais, codPostal;
        public eSocialEvtCATCatLocalAcidenteIdeLocalAcid ideLocalAcid;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCatLocalAcidenteIdeLocalAcid
    {
        public sbyte tpInsc; public string nrInsc;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCatParteAtingida
    {
        /// <summary>
        /// lateralidade has no Specified flag, so every parteAtingida carries it, as 0 when unset.
        /// </summary>
        public string codParteAting; public sbyte lateralidade;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCatAgenteCausador { public string codAgntCausador; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCatAtestado
    {
        [XmlElement(DataType = "date")] public DateTime dtAtendimento; public string hrAtendimento;
        /// <summary>
        /// indInternacao and indAfast are always written. The string fields that follow are omitted
        /// while null.
        /// </summary>
        public TS_sim_nao indInternacao; public string durTrat; public TS_sim_nao indAfast;
        public string dscLesao, dscCompLesao, diagProvavel, codCID, observacao;
        public eSocialEvtCATCatAtestadoEmitente emitente;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtCATCatAtestadoEmitente
    {
        public string nmEmit; public sbyte ideOC; public string nrOC; public TS_uf ufOC;
        /// <summary>
        /// ufOC is written only when ufOCSpecified is true. ideOC has no flag and always appears.
        /// </summary>
        [XmlIgnore] public bool ufOCSpecified;
    }
    /// <summary>
    /// Here the members are named Sim and Nao, and XmlEnum maps them to S and N in the XML. An
    /// unset field holds Sim and writes S.
    /// </summary>
    public enum TS_sim_nao { [XmlEnum("S")] Sim, [XmlEnum("N")] Nao }
    public enum TS_uf
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
}
