// S-1.3 layout classes of evtTabEstab (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S1005
{
    /// <summary>
    /// Every element of the establishment event is bound to this namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTabEstab/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTabEstab evtTabEstab; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabEstab
    {
        /// <summary>
        /// Child order follows field order (ideEvento, ideEmpregador, infoEstab), and Id becomes an
        /// attribute of evtTabEstab.
        /// </summary>
        public T_ideEvento_evtTab_inicial ideEvento; public T_ideEmpregador ideEmpregador;
        public eSocialEvtTabEstabInfoEstab infoEstab; [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_evtTab_inicial
    {
        public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabEstabInfoEstab
    {
        /// <summary>
        /// The runtime type of Item picks the element name among inclusao, alteracao and exclusao.
        /// A null Item writes nothing, and an unlisted type makes serialization throw.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabEstabInfoEstabInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabEstabInfoEstabAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabEstabInfoEstabExclusao))] public object Item;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabEstabInfoEstabInclusao
    {
        public T_ideEstab ideEstab; public T_dadosEstab dadosEstab;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabEstabInfoEstabAlteracao
    {
        public T_ideEstab ideEstab; public T_dadosEstab dadosEstab;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTabEstabInfoEstabExclusao { public T_ideEstab ideEstab; }
    /// <summary>
    /// tpInsc is always written, while nrInsc and iniValid are left out when null.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_ideEstab { public sbyte tpInsc; public string nrInsc, iniValid; }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosEstab
    {
        /// <summary>
        /// Each sub-object of dadosEstab is written only when it is non-null, so setting
        /// aliqGilrat, infoCaepf, infoObra or infoTrab to null drops that group from the XML.
        /// </summary>
        public string cnaePrep; public T_dadosEstabAliqGilrat aliqGilrat; public T_dadosEstabInfoCaepf infoCaepf;
        public T_dadosEstabInfoObra infoObra; public T_dadosEstabInfoTrab infoTrab;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosEstabAliqGilrat
    {
        /// <summary>
        /// fap is written only when fapSpecified is true, while aliqRat has no flag and is always
        /// written.
        /// </summary>
        public sbyte aliqRat; public decimal fap; [XmlIgnore] public bool fapSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosEstabInfoCaepf { public sbyte tpCaepf; }
    [XmlType(Namespace = Ns.Uri)] public class T_dadosEstabInfoObra { public sbyte indSubstPatrObra; }
    /// <summary>
    /// This class has no members, so a non-null infoTrab serializes as an empty infoTrab element,
    /// while a null one leaves it out.
    /// </summary>
    [XmlType(Namespace = Ns.Uri)] public class T_dadosEstabInfoTrab { }
}
