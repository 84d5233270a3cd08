// S-1.3 layout classes of evtReabreEvPer (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1298
{
    /// <summary>
    /// Every element of the period-reopening event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtReabreEvPer/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtReabreEvPer evtReabreEvPer; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtReabreEvPer
    {
        /// <summary>
        /// This event carries no payload block, so the XML holds only ideEvento and ideEmpregador
        /// plus the Id attribute.
        /// </summary>
        public T_ideEvento_folha_sem_retificacao ideEvento; public T_ideEmpregador ideEmpregador;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_folha_sem_retificacao
    {
        /// <summary>
        /// indApuracao, tpAmb and procEmi are always written, while perApur and verProc are left
        /// out when null.
        /// </summary>
        public sbyte indApuracao; public string perApur; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
}
