// S-1.3 layout classes of evtInfoComplPer (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1280
{
    /// <summary>
    /// Every element of the complementary-information event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtInfoComplPer/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtInfoComplPer evtInfoComplPer; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoComplPer
    {
        /// <summary>
        /// Children follow field order, and infoSubstPatr and infoAtivConcom are each left out
        /// entirely when null.
        /// </summary>
        public T_ideEvento_folha ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtInfoComplPerInfoSubstPatr infoSubstPatr;
        public eSocialEvtInfoComplPerInfoAtivConcom infoAtivConcom; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_folha
    {
        /// <summary>
        /// The sbyte fields are always written, and perApur and verProc drop out when null.
        /// </summary>
        public sbyte indRetif, indApuracao; public string perApur; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoComplPerInfoSubstPatr
    {
        /// <summary>
        /// Both fields lack Specified flags, so a non-null infoSubstPatr always carries
        /// indSubstPatr and percRedContrib, 0 when unset.
        /// </summary>
        public sbyte indSubstPatr; public decimal percRedContrib;
    }
    /// <summary>
    /// fatorMes and fator13 are always written together, as 0 when unset, whenever infoAtivConcom
    /// is non-null.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtInfoComplPerInfoAtivConcom { public decimal fatorMes, fator13; }
}
