// S-1.3 layout classes of evtFechaEvPer (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1299
{
    /// <summary>
    /// Every XmlType and XmlRoot below takes its namespace from this one constant, so the whole
    /// event tree is written in a single XML namespace, and editing the string moves every element
    /// at once.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtFechaEvPer/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtFechaEvPer evtFechaEvPer; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtFechaEvPer
    {
        public T_ideEvento_folha_sem_retificacao ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtFechaEvPerInfoFech infoFech; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_folha_sem_retificacao
    {
        /// <summary>
        /// XmlSerializer writes these fields as child elements in declaration order, so reordering
        /// them changes the element order the schema expects.
        /// </summary>
        public sbyte indApuracao; public string perApur; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtFechaEvPerInfoFech
    {
        /// <summary>
        /// Enum fields without a Specified flag are always written, and an unset one holds its
        /// first member, so it comes out as S. The string transDCTFWeb is left out while it is
        /// null.
        /// </summary>
        public TS_sim_nao evtRemun, evtPgtos, evtComProd, evtContratAvNP, evtInfoComplPer; public string transDCTFWeb;
        /// <summary>
        /// naoValid is emitted only while naoValidSpecified is true, and the flag itself never
        /// appears in the XML.
        /// </summary>
        public TS_sim_nao naoValid; [XmlIgnore] public bool naoValidSpecified;
    }
    public enum TS_sim_nao { S, N }
}
