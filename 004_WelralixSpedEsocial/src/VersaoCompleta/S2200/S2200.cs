// eSocial layout 2.5 (v02_05_00) classes of event S-2200, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2200
{
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtAdmissao/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        /// <summary>
        /// The root wraps a single evtAdmissao. If evtAdmissao is null, the output is an empty
        /// eSocial element.
        /// </summary>
        public eSocialEvtAdmissao evtAdmissao;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissao {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        /// <summary>
        /// XML element order follows the field order here: ideEvento, ideEmpregador, trabalhador,
        /// vinculo. Id is placed as an attribute on evtAdmissao itself.
        /// </summary>
        public eSocialEvtAdmissaoTrabalhador trabalhador;
        public eSocialEvtAdmissaoVinculo vinculo;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        /// <summary>
        /// indRetif is a plain sbyte, not an enum, so any value from -128 to 127 is written as its
        /// number with no check.
        /// </summary>
        public sbyte indRetif;
        /// <summary>
        /// nrRecibo is a string, so leaving it null drops the element.
        /// </summary>
        public string nrRecibo;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoTrabalhador {
        public string cpfTrab;
        public string nisTrab;
        public string nmTrab;
        public string sexo;
        /// <summary>
        /// racaCor has no Specified flag, so it is always written, as 0 if never set.
        /// </summary>
        public sbyte racaCor;
        public sbyte estCiv;
        /// <summary>
        /// By XmlSerializer convention, estCiv is written only when estCivSpecified is true,
        /// because an sbyte cannot be null. On reading, the flag turns true when the element is
        /// present. Setting estCiv without the flag silently drops it.
        /// </summary>
        [XmlIgnore] public bool estCivSpecified;
        public string grauInstr;
        public string indPriEmpr;
        public eSocialEvtAdmissaoTrabalhadorNascimento nascimento;
        public eSocialEvtAdmissaoTrabalhadorDocumentos documentos;
        public eSocialEvtAdmissaoTrabalhadorEndereco endereco;
        public TTrabEstrang trabEstrangeiro;
        public eSocialEvtAdmissaoTrabalhadorInfoDeficiencia infoDeficiencia;
        /// <summary>
        /// Each TDependente becomes its own dependente element under trabalhador, with no wrapper.
        /// A null or empty list emits nothing.
        /// </summary>
        [XmlElement] public List<TDependente> dependente;
        public TContato contato;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoTrabalhadorNascimento {
        /// <summary>
        /// Written as yyyy-MM-dd whenever nascimento is non-null, and as 0001-01-01 if unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        public string codMunic;
        public string uf;
        public string paisNascto;
        public string paisNac;
        public string nmMae;
        public string nmPai;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoTrabalhadorDocumentos {
        /// <summary>
        /// Each document block is optional through its reference. A null block is omitted, so only
        /// the assigned documents appear, in the order CTPS, RIC, RG, RNE, OC, CNH.
        /// </summary>
        public TCtps CTPS;
        public TRic RIC;
        public TRg RG;
        public TRne RNE;
        public TOc OC;
        public TCnh CNH;
    }
    [XmlType(Namespace = Ns.V)] public class TCtps {
        public string nrCtps;
        public string serieCtps;
        public string ufCtps;
    }
    [XmlType(Namespace = Ns.V)] public class TRic {
        public string nrRic;
        public string orgaoEmissor;
        [XmlElement(DataType = "date")] public DateTime dtExped;
        /// <summary>
        /// dtExped is written only when dtExpedSpecified is true. For example, assigning dtExped
        /// without setting the flag leaves RIC with just nrRic and orgaoEmissor.
        /// </summary>
        [XmlIgnore] public bool dtExpedSpecified;
    }
    [XmlType(Namespace = Ns.V)] public class TRg {
        public string nrRg;
        public string orgaoEmissor;
        [XmlElement(DataType = "date")] public DateTime dtExped;
        [XmlIgnore] public bool dtExpedSpecified;
    }
    [XmlType(Namespace = Ns.V)] public class TRne {
        public string nrRne;
        public string orgaoEmissor;
        [XmlElement(DataType = "date")] public DateTime dtExped;
        [XmlIgnore] public bool dtExpedSpecified;
    }
    [XmlType(Namespace = Ns.V)] public class TOc {
        public string nrOc;
        public string orgaoEmissor;
        [XmlElement(DataType = "date")] public DateTime dtExped;
        [XmlIgnore] public bool dtExpedSpecified;
        /// <summary>
        /// OC has two optional dates, each governed by its own flag, so dtExped and dtValid can be
        /// emitted independently.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtValid;
        [XmlIgnore] public bool dtValidSpecified;
    }
    [XmlType(Namespace = Ns.V)] public class TCnh {
        public string nrRegCnh;
        public string ufCnh;
        /// <summary>
        /// Unlike OC's dtValid, CNH's dtValid has no Specified flag and is always written when CNH
        /// is non-null.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtValid;
        public string categoriaCnh;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoTrabalhadorEndereco {
        /// <summary>
        /// Item may hold only a TEnderecoBrasil, which is written as a brasil element. Any other
        /// object type makes serialization throw, and null omits the content.
        /// </summary>
        [XmlElement("brasil", typeof(TEnderecoBrasil))]
        public object Item;
    }
    [XmlType(Namespace = Ns.V)] public class TEnderecoBrasil {
        public string tpLograd;
        public string dscLograd;
        public string nrLograd;
        public string complemento;
        public string bairro;
        public string cep;
        public string codMunic;
        public string uf;
    }
    [XmlType(Namespace = Ns.V)] public class TTrabEstrang {
        [XmlElement(DataType = "date")] public DateTime dtChegada;
        /// <summary>
        /// dtChegada is written only when dtChegadaSpecified is true. classTrabEstrang has no flag
        /// and is always written.
        /// </summary>
        [XmlIgnore] public bool dtChegadaSpecified;
        public sbyte classTrabEstrang;
        public string casadoBr;
        public string filhosBr;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoTrabalhadorInfoDeficiencia {
        /// <summary>
        /// Every value here is a string, so values are written verbatim and nulls are omitted.
        /// Nothing restricts them to particular letters.
        /// </summary>
        public string defFisica;
        public string defVisual;
        public string defAuditiva;
        public string defMental;
        public string defIntelectual;
        public string reabReadap;
        public string infoCota;
    }
    [XmlType(Namespace = Ns.V)] public class TDependente {
        public string tpDep;
        public string nmDep;
        /// <summary>
        /// Each dependent's birth date is always written, as yyyy-MM-dd, or as 0001-01-01 when
        /// unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        public string cpfDep;
        public string depIRRF;
        public string depSF;
        public string incTrab;
    }
    [XmlType(Namespace = Ns.V)] public class TContato {
        public string fonePrinc;
        public string foneAlternat;
        public string emailPrinc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculo {
        public string matricula;
        public sbyte tpRegTrab;
        public sbyte tpRegPrev;
        /// <summary>
        /// Strings such as nrRecInfPrelim and cadIni are omitted when null, so they need no
        /// Specified flag.
        /// </summary>
        public string nrRecInfPrelim;
        public string cadIni;
        public eSocialEvtAdmissaoVinculoInfoRegimeTrab infoRegimeTrab;
        public eSocialEvtAdmissaoVinculoInfoContrato infoContrato;
        public eSocialEvtAdmissaoVinculoSucessaoVinc sucessaoVinc;
        public eSocialEvtAdmissaoVinculoAfastamento afastamento;
        public eSocialEvtAdmissaoVinculoDesligamento desligamento;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrab {
        /// <summary>
        /// Item accepts only an infoCeletista object, which is written as an infoCeletista element.
        /// Any other type fails serialization.
        /// </summary>
        [XmlElement("infoCeletista", typeof(eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletista))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletista {
        [XmlElement(DataType = "date")] public DateTime dtAdm;
        public sbyte tpAdmissao;
        public sbyte indAdmissao;
        public sbyte tpRegJor;
        public sbyte natAtividade;
        /// <summary>
        /// dtBase is a number that is emitted only when dtBaseSpecified is true.
        /// </summary>
        public sbyte dtBase;
        [XmlIgnore] public bool dtBaseSpecified;
        public string cnpjSindCategProf;
        public TFgts FGTS;
        public eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporario trabTemporario;
    }
    [XmlType(Namespace = Ns.V)] public class TFgts {
        public sbyte opcFGTS;
        /// <summary>
        /// dtOpcFGTS appears only when dtOpcFGTSSpecified is set. opcFGTS is always written.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtOpcFGTS;
        [XmlIgnore] public bool dtOpcFGTSSpecified;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporario {
        public sbyte hipLeg;
        public string justContr;
        public sbyte tpInclContr;
        public eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTomadorServ ideTomadorServ;
        /// <summary>
        /// Each list item becomes a repeated ideTrabSubstituido element directly under
        /// trabTemporario.
        /// </summary>
        [XmlElement] public List<eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido> ideTrabSubstituido;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTomadorServ {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido {
        public string cpfTrabSubst;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoContrato {
        public string codCargo;
        public string codCateg;
        public TRemun remuneracao;
        public eSocialEvtAdmissaoVinculoInfoContratoDuracao duracao;
        public eSocialEvtAdmissaoVinculoInfoContratoLocalTrabalho localTrabalho;
        public eSocialEvtAdmissaoVinculoInfoContratoHorContratual horContratual;
        [XmlElement] public List<eSocialEvtAdmissaoVinculoInfoContratoFiliacaoSindical> filiacaoSindical;
    }
    [XmlType(Namespace = Ns.V)] public class TRemun {
        public decimal vrSalFx;
        /// <summary>
        /// vrSalFx is always written. For example, 1500.5m comes out as 1500.5, with a dot as
        /// separator regardless of culture.
        /// </summary>
        public sbyte undSalFixo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoContratoDuracao {
        public sbyte tpContr;
        [XmlElement(DataType = "date")] public DateTime dtTerm;
        /// <summary>
        /// dtTerm is written only when dtTermSpecified is true, so leaving the flag false omits the
        /// end date entirely.
        /// </summary>
        [XmlIgnore] public bool dtTermSpecified;
        public string clauAssec;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoContratoLocalTrabalho {
        /// <summary>
        /// The two location blocks are independent references, and each is written when non-null.
        /// Nothing here enforces that only one is set.
        /// </summary>
        public TLocalTrab localTrabGeral;
        public TEnderecoBrasil localTrabDom;
    }
    [XmlType(Namespace = Ns.V)] public class TLocalTrab {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoContratoHorContratual {
        public decimal qtdHrsSem;
        /// <summary>
        /// qtdHrsSem is written only when qtdHrsSemSpecified is true. tpJornada and tmpParc are
        /// always written.
        /// </summary>
        [XmlIgnore] public bool qtdHrsSemSpecified;
        public sbyte tpJornada;
        public string dscTpJorn;
        public sbyte tmpParc;
        /// <summary>
        /// Each THorario becomes one horario element, in list order, with no wrapper element.
        /// </summary>
        [XmlElement] public List<THorario> horario;
    }
    [XmlType(Namespace = Ns.V)] public class THorario {
        public sbyte dia;
        public string codHorContrat;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoInfoContratoFiliacaoSindical {
        public string cnpjSindTrab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoSucessaoVinc {
        public sbyte tpInscAnt;
        public string cnpjEmpregAnt;
        public string matricAnt;
        /// <summary>
        /// dtTransf has no flag, so whenever sucessaoVinc is non-null its date is written, as
        /// 0001-01-01 if left unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtTransf;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoAfastamento {
        /// <summary>
        /// afastamento and desligamento appear only when their objects are non-null. Once present,
        /// their dates are always written.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtIniAfast;
        public string codMotAfast;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAdmissaoVinculoDesligamento {
        [XmlElement(DataType = "date")] public DateTime dtDeslig;
    }
}
