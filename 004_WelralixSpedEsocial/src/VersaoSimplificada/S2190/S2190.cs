// S-1.3 layout classes of evtAdmPrelim (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2190
{
    /// <summary>
    /// Every XmlType and XmlRoot in this event points at this constant, so all elements share one
    /// namespace, and changing it changes them all.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtAdmPrelim/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtAdmPrelim evtAdmPrelim; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmPrelim
    {
        public T_ideEvento_trab_admissao ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtAdmPrelimInfoRegPrelim infoRegPrelim; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab_admissao
    {
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmPrelimInfoRegPrelim
    {
        /// <summary>
        /// DataType date writes only the calendar part, as yyyy-MM-dd. These two dates have no
        /// Specified flag, so they are always emitted, and an unset one comes out as 0001-01-01.
        /// </summary>
        public string cpfTrab; [XmlElement(DataType = "date")] public DateTime dtNascto;
        [XmlElement(DataType = "date")] public DateTime dtAdm; public string matricula, codCateg; public sbyte natAtividade;
        /// <summary>
        /// natAtividade is written only while natAtividadeSpecified is true, so an unset 0 stays
        /// out of the XML. infoRegCTPS is omitted entirely while null.
        /// </summary>
        [XmlIgnore] public bool natAtividadeSpecified; public eSocialEvtAdmPrelimInfoRegPrelimInfoRegCTPS infoRegCTPS;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtAdmPrelimInfoRegPrelimInfoRegCTPS
    {
        /// <summary>
        /// vrSalFx is converted without regard to culture, so its decimal separator is a dot.
        /// undSalFixo and tpContr are always written, as 0 when unset.
        /// </summary>
        public string CBOCargo; public decimal vrSalFx; public sbyte undSalFixo, tpContr;
        /// <summary>
        /// dtTerm reaches the XML only if dtTermSpecified is true; setting the date alone is not
        /// enough.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtTerm; [XmlIgnore] public bool dtTermSpecified;
    }
}
