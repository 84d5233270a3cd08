// S-1.3 layout classes of evtTSVInicio (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2300
{
    /// <summary>
    /// These types reuse names from the other event files, but they sit in their own C# namespace
    /// and bind to this URI. Each one is therefore written under the evtTSVInicio namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTSVInicio/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTSVInicio evtTSVInicio; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicio
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtTSVInicioTrabalhador trabalhador; public eSocialEvtTSVInicioInfoTSVInicio infoTSVInicio;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif, tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioTrabalhador
    {
        /// <summary>
        /// sexo has no Specified flag and is always written; when unset it is M, the first member
        /// of TS_sexoTrab. racaCor is always written too. estCiv appears only when estCivSpecified
        /// is set.
        /// </summary>
        public string cpfTrab, nmTrab; public TS_sexoTrab sexo; public sbyte racaCor, estCiv;
        /// <summary>
        /// grauInstr is written through the XmlEnum codes below, so Item05 goes out as 05, and an
        /// unset value is Item01 and writes 01. A null nmSoc is left out.
        /// </summary>
        [XmlIgnore] public bool estCivSpecified; public TS_grauInstr grauInstr; public string nmSoc;
        public T_nascimento nascimento; public eSocialEvtTSVInicioTrabalhadorEndereco endereco;
        public eSocialEvtTSVInicioTrabalhadorTrabImig trabImig;
        public eSocialEvtTSVInicioTrabalhadorInfoDeficiencia infoDeficiencia;
        [XmlElement] public List<eSocialEvtTSVInicioTrabalhadorDependente> dependente; public T_contato contato;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_nascimento
    {
        [XmlElement(DataType = "date")] public DateTime dtNascto; public string paisNascto, paisNac;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioTrabalhadorEndereco
    {
        /// <summary>
        /// Item is written as a brasil element only when it holds a T_endereco_brasil, and null
        /// writes nothing. Any other type makes serialization fail, because no element name is
        /// mapped to it.
        /// </summary>
        [XmlElement("brasil", typeof(T_endereco_brasil))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_endereco_brasil
    {
        /// <summary>
        /// uf has no Specified flag here, so it is always written by member name, as AC when unset.
        /// </summary>
        public string tpLograd, dscLograd, nrLograd, complemento, bairro, cep, codMunic; public TS_uf uf;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioTrabalhadorTrabImig
    {
        /// <summary>
        /// tmpResid is written only when tmpResidSpecified is set. condIng is always written.
        /// </summary>
        public sbyte tmpResid; [XmlIgnore] public bool tmpResidSpecified; public sbyte condIng;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioTrabalhadorInfoDeficiencia
    {
        /// <summary>
        /// Each flag is written as S or N. A flag left unset defaults to S, the enum's first
        /// member, not to N.
        /// </summary>
        public TS_sim_nao defFisica, defVisual, defAuditiva, defMental, defIntelectual, reabReadap;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioTrabalhadorDependente
    {
        /// <summary>
        /// Each dependent is written as its own dependente element, in list order. dtNascto is
        /// always written, and a null cpfDep or descrDep is left out.
        /// </summary>
        public string tpDep, nmDep; [XmlElement(DataType = "date")] public DateTime dtNascto; public string cpfDep;
        public TS_sim_nao depIRRF, depSF, incTrab; public string descrDep;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_contato { public string fonePrinc, emailPrinc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioInfoTSVInicio
    {
        public string cadIni, matricula, codCateg; [XmlElement(DataType = "date")] public DateTime dtInicio;
        /// <summary>
        /// natAtividade appears only when natAtividadeSpecified is true. dtInicio has no flag and
        /// is always written.
        /// </summary>
        public sbyte natAtividade; [XmlIgnore] public bool natAtividadeSpecified;
        public eSocialEvtTSVInicioInfoTSVInicioInfoComplementares infoComplementares;
        public eSocialEvtTSVInicioInfoTSVInicioAfastamento afastamento;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioInfoTSVInicioInfoComplementares
    {
        public eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresCargoFuncao cargoFuncao; public T_remuneracao remuneracao;
        public eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresFGTS FGTS; public T_infoEstagiario infoEstagiario;
        public T_localTrabGeral localTrabGeral;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresCargoFuncao
    {
        public string nmCargo, CBOCargo;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_remuneracao { public decimal vrSalFx; public sbyte undSalFixo; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresFGTS
    {
        [XmlElement(DataType = "date")] public DateTime dtOpcFGTS;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiario
    {
        /// <summary>
        /// natEstagio is always written and defaults to O. nivEstagio is written only when
        /// nivEstagioSpecified is set.
        /// </summary>
        public T_infoEstagiarioNatEstagio natEstagio; public sbyte nivEstagio; [XmlIgnore] public bool nivEstagioSpecified;
        public string areaAtuacao, nrApol; [XmlElement(DataType = "date")] public DateTime dtPrevTerm;
        public T_infoEstagiarioInstEnsino instEnsino; public T_infoEstagiarioAgeIntegracao ageIntegracao;
        public T_infoEstagiarioSupervisorEstagio supervisorEstagio;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiarioInstEnsino
    {
        public string cnpjInstEnsino, nmRazao, dscLograd, nrLograd, bairro, cep, codMunic; public TS_uf uf;
        /// <summary>
        /// In this event uf is dropped unless ufSpecified is set, so an institution address can
        /// omit the state.
        /// </summary>
        [XmlIgnore] public bool ufSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiarioAgeIntegracao { public string cnpjAgntInteg; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiarioSupervisorEstagio { public string cpfSupervisor; }
    [XmlType(Namespace = Ns.Uri)] public class T_localTrabGeral { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVInicioInfoTSVInicioAfastamento
    {
        [XmlElement(DataType = "date")] public DateTime dtIniAfast; public string codMotAfast;
    }
    public enum TS_sexoTrab { M, F }
    public enum TS_grauInstr
    {
        /// <summary>
        /// The XmlEnum names make each member serialize as its two-digit code, and reading maps the
        /// same codes back to the members.
        /// </summary>
        [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04,
        [XmlEnum("05")] Item05, [XmlEnum("06")] Item06, [XmlEnum("07")] Item07, [XmlEnum("08")] Item08,
        [XmlEnum("09")] Item09, [XmlEnum("10")] Item10, [XmlEnum("11")] Item11, [XmlEnum("12")] Item12
    }
    public enum TS_uf
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
    public enum TS_sim_nao { S, N }
    public enum T_infoEstagiarioNatEstagio { O, N }
}
