// eSocial layout 2.5 (v02_05_00) classes of event S-2306, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S2306
{
    /// <summary>
    /// Serializes one event with XmlSerializer. eSocial holds evtTSVAltContr, whose
    /// ideTrabSemVinculo holds cpfTrab, nisTrab and codCateg, and whose infoTSVAlteracao holds
    /// dtAlteracao and optional complementary blocks. Elements use namespace Ns.V and field
    /// declaration order. Null references are omitted, and value-type fields are always written
    /// unless a Specified flag gates them.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTSVAltContr/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTSVAltContr evtTSVAltContr;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContr {
        public TIdeEveTrab ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTSVAltContrIdeTrabSemVinculo ideTrabSemVinculo;
        public eSocialEvtTSVAltContrInfoTSVAlteracao infoTSVAlteracao;
        /// <summary>
        /// Id is written as an ID-typed attribute on evtTSVAltContr rather than as a child element.
        /// </summary>
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEveTrab {
        public sbyte indRetif;
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrIdeTrabSemVinculo {
        public string cpfTrab;
        public string nisTrab;
        public string codCateg;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracao {
        /// <summary>
        /// dtAlteracao is written date-only and has no flag, so leaving it unset writes 0001-01-01.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAlteracao;
        public sbyte natAtividade;
        /// <summary>
        /// natAtividade appears only when natAtividadeSpecified is true, and the serializer sets
        /// the flag on reading when the element is present.
        /// </summary>
        [XmlIgnore] public bool natAtividadeSpecified;
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementares infoComplementares;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementares {
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresCargoFuncao cargoFuncao;
        /// <summary>
        /// cargoFuncao, remuneracao and infoEstagiario are each omitted when null, so any subset of
        /// them can be sent.
        /// </summary>
        public TRemun remuneracao;
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiario infoEstagiario;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresCargoFuncao {
        public string codCargo;
    }
    [XmlType(Namespace = Ns.V)] public class TRemun {
        public decimal vrSalFx;
        /// <summary>
        /// TRemun always writes both fields. vrSalFx keeps the decimal's scale, so 2000.00m is
        /// written as 2000.00.
        /// </summary>
        public sbyte undSalFixo;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiario {
        public string natEstagio;
        /// <summary>
        /// nivEstagio is an sbyte with no flag, always written, as 0 when unset.
        /// </summary>
        public sbyte nivEstagio;
        public string areaAtuacao;
        public string nrApol;
        public decimal vlrBolsa;
        /// <summary>
        /// vlrBolsa is written only when vlrBolsaSpecified is true, so 0 can be sent on purpose or
        /// left out.
        /// </summary>
        [XmlIgnore] public bool vlrBolsaSpecified;
        /// <summary>
        /// dtPrevTerm has no flag and is always written date-only.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtPrevTerm;
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioInstEnsino instEnsino;
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioAgeIntegracao ageIntegracao;
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioSupervisorEstagio supervisorEstagio;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioInstEnsino {
        public string cnpjInstEnsino;
        public string nmRazao;
        public string dscLograd;
        public string nrLograd;
        public string bairro;
        public string cep;
        public string codMunic;
        public string uf;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioAgeIntegracao {
        public string cnpjAgntInteg;
        public string nmRazao;
        public string dscLograd;
        public string nrLograd;
        public string bairro;
        public string cep;
        public string codMunic;
        public string uf;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioSupervisorEstagio {
        public string cpfSupervisor;
        public string nmSuperv;
    }
}
