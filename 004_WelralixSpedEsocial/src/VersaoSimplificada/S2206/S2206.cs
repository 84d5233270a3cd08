// S-1.3 layout classes of evtAltContratual (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2206
{
    /// <summary>
    /// Every type of this event uses this namespace, so the whole contract change tree is written
    /// in one XML namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtAltContratual/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtAltContratual evtAltContratual; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratual
    {
        /// <summary>
        /// ideVinculo carries cpfTrab and matricula, and each is omitted while null. The fields
        /// here serialize in declaration order.
        /// </summary>
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador; public T_ideVinculo ideVinculo;
        public eSocialEvtAltContratualAltContratual altContratual; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif, tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideVinculo { public string cpfTrab, matricula; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratual
    {
        /// <summary>
        /// dtAlteracao is always written. dtEf appears only while dtEfSpecified is true, so an
        /// unset 0001-01-01 stays out.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAlteracao; [XmlElement(DataType = "date")] public DateTime dtEf;
        [XmlIgnore] public bool dtEfSpecified; public string dscAlt;
        public eSocialEvtAltContratualAltContratualVinculo vinculo;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculo
    {
        /// <summary>
        /// tpRegPrev is always written, as 0 when unset. infoRegimeTrab and infoContrato disappear
        /// while null.
        /// </summary>
        public sbyte tpRegPrev; public eSocialEvtAltContratualAltContratualVinculoInfoRegimeTrab infoRegimeTrab;
        public eSocialEvtAltContratualAltContratualVinculoInfoContrato infoContrato;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculoInfoRegimeTrab
    {
        /// <summary>
        /// Unlike the admission event, infoCeletista is a plain typed field, not a choice object,
        /// so null simply omits it.
        /// </summary>
        public eSocialEvtAltContratualAltContratualVinculoInfoRegimeTrabInfoCeletista infoCeletista;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculoInfoRegimeTrabInfoCeletista
    {
        /// <summary>
        /// Only dtBase is guarded. tpRegJor and natAtividade always appear, as 0 when unset.
        /// </summary>
        public sbyte tpRegJor, natAtividade, dtBase; [XmlIgnore] public bool dtBaseSpecified;
        public string cnpjSindCategProf; public T_aprend aprend;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_aprend
    {
        /// <summary>
        /// tpInsc is written only when tpInscSpecified is true. indAprend has no flag and is always
        /// emitted.
        /// </summary>
        public sbyte indAprend; public string cnpjEntQual; public sbyte tpInsc; [XmlIgnore] public bool tpInscSpecified;
        public string nrInsc, cnpjPrat;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculoInfoContrato
    {
        /// <summary>
        /// acumCargo follows acumCargoSpecified, and an unset but flagged value writes S.
        /// </summary>
        public string nmCargo, CBOCargo; public TS_sim_nao acumCargo; [XmlIgnore] public bool acumCargoSpecified;
        public string codCateg; public T_remuneracao remuneracao;
        public eSocialEvtAltContratualAltContratualVinculoInfoContratoDuracao duracao;
        public eSocialEvtAltContratualAltContratualVinculoInfoContratoLocalTrabalho localTrabalho;
        public T_horContratual horContratual;
        /// <summary>
        /// Each observation becomes a repeated observacoes element with no wrapper, in list order,
        /// and a null or empty list writes none.
        /// </summary>
        [XmlElement] public List<eSocialEvtAltContratualAltContratualVinculoInfoContratoObservacoes> observacoes;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_remuneracao { public decimal vrSalFx; public sbyte undSalFixo; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculoInfoContratoDuracao
    {
        /// <summary>
        /// tpContr is always present. dtTerm needs dtTermSpecified, and this duracao has no
        /// clauAssec.
        /// </summary>
        public sbyte tpContr; [XmlElement(DataType = "date")] public DateTime dtTerm;
        [XmlIgnore] public bool dtTermSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculoInfoContratoLocalTrabalho
    {
        /// <summary>
        /// Either location block is omitted while null. localTempDom uses T_endereco_brasil
        /// directly.
        /// </summary>
        public T_localTrabGeral localTrabGeral; public T_endereco_brasil localTempDom;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_localTrabGeral { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_endereco_brasil
    {
        public string tpLograd, dscLograd, nrLograd, complemento, bairro, cep, codMunic; public TS_uf uf;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_horContratual
    {
        /// <summary>
        /// qtdHrsSem and horNoturno depend on their flags. tpJornada and tmpParc are always
        /// written.
        /// </summary>
        public decimal qtdHrsSem; [XmlIgnore] public bool qtdHrsSemSpecified; public sbyte tpJornada, tmpParc;
        public TS_sim_nao horNoturno; [XmlIgnore] public bool horNoturnoSpecified; public string dscJorn;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAltContratualAltContratualVinculoInfoContratoObservacoes
    {
        public string observacao;
    }
    public enum TS_uf
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
    /// <summary>
    /// Members are written by name, so S and N are the only texts produced, and an unset value is
    /// S.
    /// </summary>
    public enum TS_sim_nao { S, N }
}
