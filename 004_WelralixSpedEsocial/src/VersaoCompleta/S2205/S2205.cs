// eSocial layout 2.5 (v02_05_00) classes of event S-2205, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2205
{
    /// <summary>
    /// Namespace of evtAltCadastral. Its TCtps, TRg, TEmpregador and other types are distinct C#
    /// types from same-named ones in other event namespaces, so objects cannot be shared across
    /// events without copying.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtAltCadastral/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtAltCadastral evtAltCadastral;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastral {
        /// <summary>
        /// These fields serialize in this order as child elements of evtAltCadastral, and Id
        /// becomes an attribute of that element.
        /// </summary>
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtAltCadastralIdeTrabalhador ideTrabalhador;
        public eSocialEvtAltCadastralAlteracao alteracao;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        /// <summary>
        /// indRetif is a raw sbyte, written as its number without a range check. This TIdeEveTrab
        /// has no nrRecibo field, so no nrRecibo element can be produced for this event.
        /// </summary>
        public sbyte indRetif;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralIdeTrabalhador {
        public string cpfTrab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralAlteracao {
        /// <summary>
        /// dtAlteracao has no Specified flag, so it is always written as yyyy-MM-dd when alteracao
        /// is non-null, and as 0001-01-01 if unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAlteracao;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhador dadosTrabalhador;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhador {
        public string nisTrab;
        public string nmTrab;
        public string sexo;
        public sbyte racaCor;
        public sbyte estCiv;
        /// <summary>
        /// estCiv is emitted only when estCivSpecified is true. racaCor has no flag and is always
        /// written.
        /// </summary>
        [XmlIgnore] public bool estCivSpecified;
        public string grauInstr;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorNascimento nascimento;
        /// <summary>
        /// A null documentos, endereco, trabEstrangeiro, infoDeficiencia or contato is omitted, as
        /// is any null string such as nisTrab.
        /// </summary>
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDocumentos documentos;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorEndereco endereco;
        public TTrabEstrang trabEstrangeiro;
        public eSocialEvtAltCadastralAlteracaoDadosTrabalhadorInfoDeficiencia infoDeficiencia;
        /// <summary>
        /// Each dependent becomes a repeated dependente element directly under dadosTrabalhador. A
        /// null or empty list adds none.
        /// </summary>
        [XmlElement] public List<TDependente> dependente;
        public TContato contato;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorNascimento {
        /// <summary>
        /// Always written whenever nascimento is non-null, because no flag exists to suppress it.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtNascto;
        public string codMunic;
        public string uf;
        public string paisNascto;
        public string paisNac;
        public string nmMae;
        public string nmPai;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDocumentos {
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
        /// dtExped appears only if dtExpedSpecified is true. The same pattern holds for RG, RNE and
        /// OC.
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
        /// OC's validity date has its own flag, independent of dtExped.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtValid;
        [XmlIgnore] public bool dtValidSpecified;
    }
    [XmlType(Namespace = Ns.V)] public class TCnh {
        public string nrRegCnh;
        public string ufCnh;
        /// <summary>
        /// CNH's validity date has no flag and is always written when CNH is present.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtValid;
        public string categoriaCnh;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorEndereco {
        /// <summary>
        /// Item accepts only a TEnderecoBrasil, serialized as brasil. Any other type throws during
        /// serialization.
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
        /// dtChegada is written only when dtChegadaSpecified is true.
        /// </summary>
        [XmlIgnore] public bool dtChegadaSpecified;
        public sbyte classTrabEstrang;
        public string casadoBr;
        public string filhosBr;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltCadastralAlteracaoDadosTrabalhadorInfoDeficiencia {
        /// <summary>
        /// Each value is a string written as given, and nulls are left out.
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
        /// Always written for each dependent, because there is no Specified flag.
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
}
