// S-1.3 layout classes of evtReintegr (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2298
{
    /// <summary>
    /// Every type in this file binds to this URI, so evtReintegr and all its child elements are
    /// written in this one namespace, apart from the same-named types in the other event files.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtReintegr/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtReintegr evtReintegr; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtReintegr
    {
        public T_ideEvento_trab ideEvento; public T_ideEmpregador ideEmpregador; public T_ideVinculo ideVinculo;
        /// <summary>
        /// Id is written as an attribute of evtReintegr, not as a child element. When Id is null,
        /// the attribute is left out.
        /// </summary>
        public eSocialEvtReintegrInfoReintegr infoReintegr; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab
    {
        public sbyte indRetif, tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideVinculo { public string cpfTrab, matricula; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtReintegrInfoReintegr
    {
        /// <summary>
        /// Both dates are written as yyyy-MM-dd with the time of day dropped. Neither has a
        /// Specified flag, so both are always written, and an unset date comes out as 0001-01-01.
        /// </summary>
        public sbyte tpReint; [XmlElement(DataType = "date")] public DateTime dtEfetRetorno;
        [XmlElement(DataType = "date")] public DateTime dtEfeito;
    }
    public enum TS_indRetificacao { Original = 1 }
    public enum TS_tpReintegr { _9 = 9 }
}
