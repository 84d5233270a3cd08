// S-1.3 layout classes of evtTabRubrica (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1010
{
    /// <summary>
    /// Every element of the rubric table event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTabRubrica/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTabRubrica evtTabRubrica; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabRubrica
    {
        public T_ideEvento_evtTab ideEvento; public T_ideEmpregador ideEmpregador;
        /// <summary>
        /// Id is written as an attribute of evtTabRubrica and is left out when null.
        /// </summary>
        public eSocialEvtTabRubricaInfoRubrica infoRubrica; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_evtTab { public sbyte tpAmb, procEmi; public string verProc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabRubricaInfoRubrica
    {
        /// <summary>
        /// The runtime type of Item names the single choice element. For example, an Exclusao
        /// instance writes exclusao with only ideRubrica inside, while a null Item writes no choice
        /// at all.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabRubricaInfoRubricaInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabRubricaInfoRubricaAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabRubricaInfoRubricaExclusao))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabRubricaInfoRubricaInclusao
    {
        public T_ideRubrica ideRubrica; public T_dadosRubrica dadosRubrica;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabRubricaInfoRubricaAlteracao
    {
        public T_ideRubrica ideRubrica; public T_dadosRubrica dadosRubrica;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabRubricaInfoRubricaExclusao { public T_ideRubrica ideRubrica; }
    /// <summary>
    /// All three keys are strings that are left out when null. They appear under inclusao,
    /// alteracao and exclusao alike, because every branch holds a T_ideRubrica.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_ideRubrica { public string codRubr, ideTabRubr, iniValid; }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosRubrica
    {
        /// <summary>
        /// tpRubr is a value type and is always written, and the string fields follow in the listed
        /// order, each skipped when null.
        /// </summary>
        public string dscRubr, natRubr; public sbyte tpRubr; public string codIncCP, codIncIRRF, codIncFGTS, codIncPisPasep;
    }
    public enum TS_sim_nao { S, N }
}
