// S-1.3 layout classes of evtAltCadastral (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2205
{
    /// <summary>
    /// All types of this event take this namespace, so the whole change event serializes in one XML
    /// namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtAltCadastral/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtAltCadastral evtAltCadastral; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastral
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtAltCadastralIdeTrabalhador ideTrabalhador; public eSocialEvtAltCadastralAlteracao alteracao;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        /// <summary>
        /// This T_ideEvento_trab has no nrRecibo, so it writes only indRetif, tpAmb, procEmi and
        /// verProc. The three sbyte values are always present, as 0 when unset.
        /// </summary>
        public sbyte indRetif, tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralIdeTrabalhador { public string cpfTrab; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralAlteracao
    {
        /// <summary>
        /// dtAlteracao is always emitted as a date only, and a DateTime left unset comes out as
        /// 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAlteracao;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhador dadosTrabalhador;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhador
    {
        public string nmTrab; public TS_sexoTrab sexo; public sbyte racaCor, estCiv;
        /// <summary>
        /// estCiv depends on estCivSpecified, while grauInstr is always written and defaults to 01.
        /// nmSoc and paisNac are dropped while null.
        /// </summary>
        [XmlIgnore] public bool estCivSpecified; public TS_grauInstr grauInstr; public string nmSoc, paisNac;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorEndereco endereco;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorTrabImig trabImig;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorInfoDeficiencia infoDeficiencia;
        [XmlElement] public List<eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDependente> dependente;
        public T_contato contato;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorEndereco
    {
        /// <summary>
        /// The address choice accepts only T_endereco_brasil under the name brasil. Another object
        /// type fails at serialization, and null leaves endereco empty.
        /// </summary>
        [XmlElement("brasil", typeof(T_endereco_brasil))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_endereco_brasil
    {
        public string tpLograd, dscLograd, nrLograd, complemento, bairro, cep, codMunic; public TS_uf uf;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorTrabImig
    {
        /// <summary>
        /// tmpResid is guarded by its flag. condIng is always written, as 0 when unset.
        /// </summary>
        public sbyte tmpResid; [XmlIgnore] public bool tmpResidSpecified; public sbyte condIng;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorInfoDeficiencia
    {
        /// <summary>
        /// These flags use TS_sim_nao, and each one except infoCota is always written, with an
        /// unset flag coming out as S. infoCota follows infoCotaSpecified.
        /// </summary>
        public TS_sim_nao defFisica, defVisual, defAuditiva, defMental, defIntelectual, reabReadap, infoCota;
        [XmlIgnore] public bool infoCotaSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDependente
    {
        public string tpDep, nmDep; [XmlElement(DataType = "date")] public DateTime dtNascto; public string cpfDep;
        /// <summary>
        /// incTrab is emitted only when incTrabSpecified is true. depIRRF and depSF appear for
        /// every dependent.
        /// </summary>
        public TS_sim_nao depIRRF, depSF, incTrab; [XmlIgnore] public bool incTrabSpecified; public string descrDep;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_contato { public string fonePrinc, emailPrinc; }
    public enum TS_sexoTrab { M, F }
    public enum TS_grauInstr
    {
        /// <summary>
        /// Members are written as their XmlEnum text: for example, Item10 becomes 10.
        /// </summary>
        [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04,
        [XmlEnum("05")] Item05, [XmlEnum("06")] Item06, [XmlEnum("07")] Item07, [XmlEnum("08")] Item08,
        [XmlEnum("09")] Item09, [XmlEnum("10")] Item10, [XmlEnum("11")] Item11, [XmlEnum("12")] Item12
    }
    public enum TS_uf
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
    /// <summary>
    /// Members are written by name, and an unset field holds S, the first member.
    /// </summary>
    public enum TS_sim_nao { S, N }
}
