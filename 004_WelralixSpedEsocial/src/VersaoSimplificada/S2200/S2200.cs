// S-1.3 layout classes of evtAdmissao (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2200
{
    /// <summary>
    /// All types of this event take their namespace from this constant, so the full admission tree
    /// is serialized in one XML namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtAdmissao/v_S_01_03_00"; }

    /// <summary>
    /// XmlRoot makes this class the document element, named eSocial, in the event namespace, while
    /// AnonymousType keeps it from being a named schema type. If evtAdmissao is null, only an empty
    /// root is written.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtAdmissao evtAdmissao; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissao
    {
        public T_ideEvento_trab_admissao ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtAdmissaoTrabalhador trabalhador; public eSocialEvtAdmissaoVinculo vinculo;
        /// <summary>
        /// Id is written as an attribute of XML type ID rather than as a child element, and it is
        /// omitted while null.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab_admissao
    {
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoTrabalhador
    {
        /// <summary>
        /// racaCor is always written, and a 0 appears when it is unset. estCiv is emitted only
        /// while estCivSpecified is true.
        /// </summary>
        public string cpfTrab, nmTrab; public TS_sexoTrab sexo; public sbyte racaCor, estCiv;
        [XmlIgnore] public bool estCivSpecified; public TS_grauInstr grauInstr; public string nmSoc;
        public T_nascimento nascimento; public eSocialEvtAdmissaoTrabalhadorEndereco endereco;
        public eSocialEvtAdmissaoTrabalhadorTrabImig trabImig;
        public eSocialEvtAdmissaoTrabalhadorInfoDeficiencia infoDeficiencia;
        /// <summary>
        /// Because of XmlElement on the list, there is no wrapper: each item becomes a sibling
        /// dependente element, in list order, and a null or empty list writes nothing. contato
        /// follows the dependents because it is declared after them.
        /// </summary>
        [XmlElement] public List<eSocialEvtAdmissaoTrabalhadorDependente> dependente; public T_contato contato;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_nascimento
    {
        [XmlElement(DataType = "date")] public DateTime dtNascto; public string paisNascto, paisNac;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoTrabalhadorEndereco
    {
        /// <summary>
        /// Item takes only a T_endereco_brasil, written under the element name brasil. Any other
        /// object type makes serialization throw, and null leaves endereco with no child.
        /// </summary>
        [XmlElement("brasil", typeof(T_endereco_brasil))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_endereco_brasil
    {
        public string tpLograd, dscLograd, nrLograd, complemento, bairro, cep, codMunic; public TS_uf uf;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoTrabalhadorTrabImig
    {
        /// <summary>
        /// tmpResid is guarded by tmpResidSpecified. condIng has no flag and is always written, as
        /// 0 when unset.
        /// </summary>
        public sbyte tmpResid; [XmlIgnore] public bool tmpResidSpecified; public sbyte condIng;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoTrabalhadorInfoDeficiencia
    {
        /// <summary>
        /// Every flag here, including reabReadap, uses TS_defFisica. Each one except infoCota is
        /// always written, and an unset flag comes out as S because S is the first member. infoCota
        /// depends on infoCotaSpecified.
        /// </summary>
        public TS_defFisica defFisica, defVisual, defAuditiva, defMental, defIntelectual, reabReadap, infoCota;
        [XmlIgnore] public bool infoCotaSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoTrabalhadorDependente
    {
        public string tpDep, nmDep; [XmlElement(DataType = "date")] public DateTime dtNascto; public string cpfDep;
        /// <summary>
        /// dtNascto, depIRRF and depSF are written for every dependent. incTrab appears only when
        /// incTrabSpecified is true, and the strings are dropped while null.
        /// </summary>
        public TS_defFisica depIRRF, depSF, incTrab; [XmlIgnore] public bool incTrabSpecified; public string descrDep;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_contato { public string fonePrinc, emailPrinc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculo
    {
        /// <summary>
        /// tpRegTrab and tpRegPrev are sbyte values with no Specified flag, so they are always
        /// emitted, as 0 when unset.
        /// </summary>
        public string matricula; public sbyte tpRegTrab, tpRegPrev; public string cadIni;
        public eSocialEvtAdmissaoVinculoInfoRegimeTrab infoRegimeTrab;
        public eSocialEvtAdmissaoVinculoInfoContrato infoContrato;
        public eSocialEvtAdmissaoVinculoSucessaoVinc sucessaoVinc; public eSocialEvtAdmissaoVinculoAfastamento afastamento;
        public eSocialEvtAdmissaoVinculoDesligamento desligamento;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrab
    {
        /// <summary>
        /// The regime choice accepts only the infoCeletista type. Assigning another object type
        /// fails at serialization, and null writes an empty infoRegimeTrab.
        /// </summary>
        [XmlElement("infoCeletista", typeof(eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletista))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletista
    {
        [XmlElement(DataType = "date")] public DateTime dtAdm;
        /// <summary>
        /// Only dtBase has a Specified flag. tpAdmissao, indAdmissao, tpRegJor and natAtividade are
        /// always written, and any unset one appears as 0.
        /// </summary>
        public sbyte tpAdmissao, indAdmissao, tpRegJor, natAtividade, dtBase; [XmlIgnore] public bool dtBaseSpecified;
        public string cnpjSindCategProf; public eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaFGTS FGTS;
        /// <summary>
        /// FGTS, trabTemporario and aprend are reference fields, so each whole block is omitted
        /// while null. Inside FGTS, dtOpcFGTS is always written once the block exists.
        /// </summary>
        public eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporario trabTemporario; public T_aprend aprend;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaFGTS
    {
        [XmlElement(DataType = "date")] public DateTime dtOpcFGTS;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporario
    {
        public sbyte hipLeg; public string justContr;
        public eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeEstabVinc ideEstabVinc;
        /// <summary>
        /// Each substituted worker becomes its own ideTrabSubstituido element after ideEstabVinc,
        /// and a null or empty list adds none.
        /// </summary>
        [XmlElement] public List<eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido> ideTrabSubstituido;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeEstabVinc
    {
        public sbyte tpInsc; public string nrInsc;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido
    {
        public string cpfTrabSubst;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_aprend
    {
        /// <summary>
        /// In T_aprend, tpInsc is emitted only while tpInscSpecified is true, and nrInsc,
        /// cnpjEntQual and cnpjPrat are omitted while null. indAprend is always written.
        /// </summary>
        public sbyte indAprend; public string cnpjEntQual; public sbyte tpInsc; [XmlIgnore] public bool tpInscSpecified;
        public string nrInsc, cnpjPrat;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoContrato
    {
        /// <summary>
        /// acumCargo reuses TS_defFisica and is written only when acumCargoSpecified is true.
        /// </summary>
        public string nmCargo, CBOCargo; public TS_defFisica acumCargo; [XmlIgnore] public bool acumCargoSpecified;
        public string codCateg; public T_remuneracao remuneracao;
        public eSocialEvtAdmissaoVinculoInfoContratoDuracao duracao;
        public eSocialEvtAdmissaoVinculoInfoContratoLocalTrabalho localTrabalho; public T_horContratual horContratual;
    }
    /// <summary>
    /// vrSalFx and undSalFixo have no Specified flags, so a remuneracao object always carries both,
    /// with 0 for any unset value.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_remuneracao { public decimal vrSalFx; public sbyte undSalFixo; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoContratoDuracao
    {
        public sbyte tpContr; [XmlElement(DataType = "date")] public DateTime dtTerm;
        /// <summary>
        /// dtTerm and clauAssec each depend on their own Specified flag, while tpContr is always
        /// written.
        /// </summary>
        [XmlIgnore] public bool dtTermSpecified; public TS_defFisica clauAssec; [XmlIgnore] public bool clauAssecSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoInfoContratoLocalTrabalho
    {
        /// <summary>
        /// localTrabGeral and localTempDom each appear only when non-null. localTempDom reuses the
        /// brasil address type directly, with no choice wrapper.
        /// </summary>
        public T_localTrabGeral localTrabGeral; public T_endereco_brasil localTempDom;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_localTrabGeral { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_horContratual
    {
        /// <summary>
        /// qtdHrsSem and horNoturno are guarded by Specified flags. tpJornada and tmpParc are not,
        /// so they are always written.
        /// </summary>
        public decimal qtdHrsSem; [XmlIgnore] public bool qtdHrsSemSpecified; public sbyte tpJornada, tmpParc;
        public TS_defFisica horNoturno; [XmlIgnore] public bool horNoturnoSpecified; public string dscJorn;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoSucessaoVinc
    {
        /// <summary>
        /// sucessaoVinc, afastamento and desligamento are optional only as whole blocks, through
        /// null. Once one exists, its date is always written, even when unset.
        /// </summary>
        public sbyte tpInsc; public string nrInsc, matricAnt; [XmlElement(DataType = "date")] public DateTime dtTransf;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoAfastamento
    {
        [XmlElement(DataType = "date")] public DateTime dtIniAfast; public string codMotAfast;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmissaoVinculoDesligamento
    {
        [XmlElement(DataType = "date")] public DateTime dtDeslig;
    }
    public enum TS_sexoTrab { M, F }
    public enum TS_grauInstr
    {
        /// <summary>
        /// Each XmlEnum value is the text written for that member: for example, Item07 serializes
        /// as 07. An unset grauInstr holds Item01 and is written as 01.
        /// </summary>
        [XmlEnum("01")] Item01, [XmlEnum("02")] Item02, [XmlEnum("03")] Item03, [XmlEnum("04")] Item04,
        [XmlEnum("05")] Item05, [XmlEnum("06")] Item06, [XmlEnum("07")] Item07, [XmlEnum("08")] Item08,
        [XmlEnum("09")] Item09, [XmlEnum("10")] Item10, [XmlEnum("11")] Item11, [XmlEnum("12")] Item12
    }
    public enum TS_uf
    {
        /// <summary>
        /// With no XmlEnum attributes, the member name is the written text, so SP serializes as SP.
        /// An unset uf defaults to AC.
        /// </summary>
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
    public enum TS_defFisica { S, N }
}
