// eSocial layout 2.5 (v02_05_00) classes of event S-2206, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2206
{
    /// <summary>
    /// Namespace of evtAltContratual. Every type here is bound to it and is separate from
    /// same-named types in other event namespaces.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtAltContratual/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtAltContratual evtAltContratual;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratual {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        /// <summary>
        /// ideVinculo uses TIdeVinculoNisObrig, whose cpfTrab, nisTrab and matricula strings are
        /// each omitted when null.
        /// </summary>
        public TIdeVinculoNisObrig ideVinculo;
        public eSocialEvtAltContratualAltContratual altContratual;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        /// <summary>
        /// indRetif is an sbyte with no enum, so its number is written unchecked.
        /// </summary>
        public sbyte indRetif;
        public sbyte tpAmb;
        public sbyte procEmi;
        /// <summary>
        /// verProc is omitted when null. procEmi and tpAmb are always written as numbers.
        /// </summary>
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeVinculoNisObrig {
        public string cpfTrab;
        public string nisTrab;
        public string matricula;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratual {
        [XmlElement(DataType = "date")] public DateTime dtAlteracao;
        /// <summary>
        /// dtAlteracao is always written. dtEf is written only when dtEfSpecified is true.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtEf;
        [XmlIgnore] public bool dtEfSpecified;
        public eSocialEvtAltContratualAltContratualVinculo vinculo;
        public eSocialEvtAltContratualAltContratualInfoRegimeTrab infoRegimeTrab;
        public eSocialEvtAltContratualAltContratualInfoContrato infoContrato;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualVinculo {
        public sbyte tpRegPrev;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoRegimeTrab {
        /// <summary>
        /// Unlike the object Item choice in evtAdmissao, infoCeletista is a typed field here. Any
        /// assigned instance serializes, and null omits it.
        /// </summary>
        public eSocialEvtAltContratualAltContratualInfoRegimeTrabInfoCeletista infoCeletista;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoRegimeTrabInfoCeletista {
        public sbyte tpRegJor;
        public sbyte natAtividade;
        public sbyte dtBase;
        /// <summary>
        /// dtBase appears only when dtBaseSpecified is true. tpRegJor and natAtividade are always
        /// written.
        /// </summary>
        [XmlIgnore] public bool dtBaseSpecified;
        public string cnpjSindCategProf;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoContrato {
        public string codCargo;
        public string codCateg;
        public TRemun remuneracao;
        public eSocialEvtAltContratualAltContratualInfoContratoDuracao duracao;
        public eSocialEvtAltContratualAltContratualInfoContratoLocalTrabalho localTrabalho;
        public eSocialEvtAltContratualAltContratualInfoContratoHorContratual horContratual;
        /// <summary>
        /// filiacaoSindical and observacoes each flatten into repeated sibling elements under
        /// infoContrato, in that order. Nothing is emitted for a null or empty list.
        /// </summary>
        [XmlElement] public List<eSocialEvtAltContratualAltContratualInfoContratoFiliacaoSindical> filiacaoSindical;
        [XmlElement] public List<eSocialEvtAltContratualAltContratualInfoContratoObservacoes> observacoes;
    }
    [XmlType(Namespace = Ns.V)] public class TRemun {
        public decimal vrSalFx;
        /// <summary>
        /// Both pay fields are always written. For example, vrSalFx of 2000.75m becomes 2000.75,
        /// and an unset undSalFixo becomes 0.
        /// </summary>
        public sbyte undSalFixo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoContratoDuracao {
        public sbyte tpContr;
        [XmlElement(DataType = "date")] public DateTime dtTerm;
        /// <summary>
        /// dtTerm is written only when dtTermSpecified is true. tpContr is always written.
        /// </summary>
        [XmlIgnore] public bool dtTermSpecified;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoContratoLocalTrabalho {
        public TLocalTrab localTrabGeral;
        /// <summary>
        /// Each location block is written when non-null, and nothing here stops both from being
        /// set.
        /// </summary>
        public TEnderecoBrasil localTrabDom;
    }
    [XmlType(Namespace = Ns.V)] public class TLocalTrab {
        public sbyte tpInsc;
        public string nrInsc;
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
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoContratoHorContratual {
        public decimal qtdHrsSem;
        /// <summary>
        /// qtdHrsSem appears only when qtdHrsSemSpecified is set. tpJornada and tmpParc are always
        /// written.
        /// </summary>
        [XmlIgnore] public bool qtdHrsSemSpecified;
        public sbyte tpJornada;
        public string dscTpJorn;
        public sbyte tmpParc;
        /// <summary>
        /// Each list item becomes one horario element, in list order.
        /// </summary>
        [XmlElement] public List<THorario> horario;
    }
    [XmlType(Namespace = Ns.V)] public class THorario {
        public sbyte dia;
        public string codHorContrat;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoContratoFiliacaoSindical {
        public string cnpjSindTrab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtAltContratualAltContratualInfoContratoObservacoes {
        /// <summary>
        /// Each observacoes item wraps one observacao string. A null string still yields an empty
        /// observacoes element, because the item itself is non-null.
        /// </summary>
        public string observacao;
    }
}
