// S-1.3 layout classes of evtExclusao (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S3000
{
    /// <summary>
    /// Binds every type here to the evtExclusao namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtExclusao/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtExclusao evtExclusao; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExclusao
    {
        public T_ideEvento_exclusao ideEvento; public T_ideEmpregador_exclusao ideEmpregador;
        public eSocialEvtExclusaoInfoExclusao infoExclusao; [XmlAttribute(DataType = "ID")] public string Id;
    }
    /// <summary>
    /// This ideEvento has no indRetif field. tpAmb and procEmi are always written, and verProc is
    /// left out when null.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_exclusao { public sbyte tpAmb, procEmi; public string verProc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador_exclusao { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExclusaoInfoExclusao
    {
        /// <summary>
        /// ideTrabalhador and ideFolhaPagto are each left out when null. Either, both or neither
        /// can be sent alongside tpEvento and nrRecEvt.
        /// </summary>
        public string tpEvento, nrRecEvt; public eSocialEvtExclusaoInfoExclusaoIdeTrabalhador ideTrabalhador;
        public eSocialEvtExclusaoInfoExclusaoIdeFolhaPagto ideFolhaPagto;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExclusaoInfoExclusaoIdeTrabalhador { public string cpfTrab; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtExclusaoInfoExclusaoIdeFolhaPagto
    {
        /// <summary>
        /// indApuracao is written only when indApuracaoSpecified is true, so a payroll group can
        /// carry perApur alone.
        /// </summary>
        public sbyte indApuracao; [XmlIgnore] public bool indApuracaoSpecified; public string perApur;
    }
}
