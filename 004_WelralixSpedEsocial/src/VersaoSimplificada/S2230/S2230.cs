// S-1.3 layout classes of evtAfastTemp (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2230
{
    /// <summary>
    /// Every type of this event takes this namespace, so the whole leave tree is written in one XML
    /// namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtAfastTemp/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtAfastTemp evtAfastTemp; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAfastTemp
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtAfastTempIdeVinculo ideVinculo; public eSocialEvtAfastTempInfoAfastamento infoAfastamento;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    /// <summary>
    /// codCateg is an optional string here, and it is omitted while null, like cpfTrab and
    /// matricula.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAfastTempIdeVinculo { public string cpfTrab, matricula, codCateg; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAfastTempInfoAfastamento
    {
        /// <summary>
        /// iniAfastamento and fimAfastamento are independent, so either or both may be set, and a
        /// null one is omitted.
        /// </summary>
        public eSocialEvtAfastTempInfoAfastamentoIniAfastamento iniAfastamento;
        public eSocialEvtAfastTempInfoAfastamentoFimAfastamento fimAfastamento;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAfastTempInfoAfastamentoIniAfastamento
    {
        /// <summary>
        /// dtIniAfast is always written as a date. codMotAfast, observacao and perAquis are dropped
        /// while null.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtIniAfast; public string codMotAfast, observacao;
        public eSocialEvtAfastTempInfoAfastamentoIniAfastamentoPerAquis perAquis;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAfastTempInfoAfastamentoIniAfastamentoPerAquis
    {
        /// <summary>
        /// dtInicio is always emitted. dtFim appears only if dtFimSpecified is true.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtInicio; [XmlElement(DataType = "date")] public DateTime dtFim;
        [XmlIgnore] public bool dtFimSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAfastTempInfoAfastamentoFimAfastamento
    {
        /// <summary>
        /// dtTermAfast has no Specified flag, so a fimAfastamento block always carries a date,
        /// which is 0001-01-01 if unset.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtTermAfast;
    }
}
