// S-1.3 layout classes of evtTSVAltContr (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2306
{
    /// <summary>
    /// Binds every type here to the evtTSVAltContr namespace. The same-named types in S2300 are
    /// separate classes under another URI.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTSVAltContr/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTSVAltContr evtTSVAltContr; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVAltContr
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador;
        /// <summary>
        /// ideTrabSemVinculo carries cpfTrab, matricula and codCateg. Any of these strings that is
        /// null is left out of the output.
        /// </summary>
        public T_ideTrabSemVinculo ideTrabSemVinculo; public eSocialEvtTSVAltContrInfoTSVAlteracao infoTSVAlteracao;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif, tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideTrabSemVinculo { public string cpfTrab, matricula, codCateg; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVAltContrInfoTSVAlteracao
    {
        /// <summary>
        /// dtAlteracao is always written as yyyy-MM-dd. natAtividade follows it only when
        /// natAtividadeSpecified is true.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtAlteracao; public sbyte natAtividade;
        [XmlIgnore] public bool natAtividadeSpecified;
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementares infoComplementares;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementares
    {
        public eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresCargoFuncao cargoFuncao;
        /// <summary>
        /// Each of these groups is left out when null, so only the groups that are set appear under
        /// infoComplementares.
        /// </summary>
        public T_remuneracao remuneracao; public T_infoEstagiario infoEstagiario; public T_localTrabGeral localTrabGeral;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresCargoFuncao
    {
        public string nmCargo, CBOCargo;
    }
    /// <summary>
    /// Both values are always written, as 0 when unset. vrSalFx goes out with a dot as the decimal
    /// separator.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_remuneracao { public decimal vrSalFx; public sbyte undSalFixo; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiario
    {
        /// <summary>
        /// natEstagio is always written and defaults to O. nivEstagio appears only when
        /// nivEstagioSpecified is set.
        /// </summary>
        public T_infoEstagiarioNatEstagio natEstagio; public sbyte nivEstagio; [XmlIgnore] public bool nivEstagioSpecified;
        public string areaAtuacao, nrApol; [XmlElement(DataType = "date")] public DateTime dtPrevTerm;
        public T_infoEstagiarioInstEnsino instEnsino; public T_infoEstagiarioAgeIntegracao ageIntegracao;
        public T_infoEstagiarioSupervisorEstagio supervisorEstagio;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiarioInstEnsino
    {
        /// <summary>
        /// uf has no Specified flag here, unlike the S2300 class of the same name. It is always
        /// written, as AC when never set.
        /// </summary>
        public string cnpjInstEnsino, nmRazao, dscLograd, nrLograd, bairro, cep, codMunic; public TS_uf uf;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiarioAgeIntegracao { public string cnpjAgntInteg; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoEstagiarioSupervisorEstagio { public string cpfSupervisor; }
    [XmlType(Namespace = Ns.Uri)] public class T_localTrabGeral { public sbyte tpInsc; public string nrInsc; }
    /// <summary>
    /// Members are written by name, so AC through TO appear in the XML exactly as spelled here.
    /// </summary>
    public enum TS_uf
    {
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO
    }
    public enum T_infoEstagiarioNatEstagio { O, N }
}
