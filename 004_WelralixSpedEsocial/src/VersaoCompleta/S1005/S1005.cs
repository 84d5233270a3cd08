// eSocial layout 2.5 (v02_05_00) classes of event S-1005, xsd.exe style: only the types and members the generators fill.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoCompleta.S1005
{
    /// <summary>
    /// Namespace shared by every S-1005 class below; it differs from the other events' namespaces,
    /// so these types cannot be used in place of theirs.
    /// </summary>
    internal static class Ns { internal const string V = "http://www.esocial.gov.br/schema/evt/evtTabEstab/v02_05_00"; }
    [XmlType(AnonymousType = true, Namespace = Ns.V), XmlRoot(Namespace = Ns.V, IsNullable = false)] public class eSocial {
        public eSocialEvtTabEstab evtTabEstab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabEstab {
        public TIdeCadastro ideEvento;
        public TEmpregador ideEmpregador;
        public eSocialEvtTabEstabInfoEstab infoEstab;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeCadastro {
        public sbyte tpAmb;
        public sbyte procEmi;
        public string verProc;
    }
    [XmlType(Namespace = Ns.V)] public class TEmpregador {
        public sbyte tpInsc;
        public string nrInsc;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabEstabInfoEstab {
        /// <summary>
        /// One of inclusao, alteracao or exclusao, chosen by Item's runtime type; exclusao carries
        /// only ideEstab, so no dadosEstab is written for a removal.
        /// </summary>
        [XmlElement("inclusao", typeof(eSocialEvtTabEstabInfoEstabInclusao)), XmlElement("alteracao", typeof(eSocialEvtTabEstabInfoEstabAlteracao)), XmlElement("exclusao", typeof(eSocialEvtTabEstabInfoEstabExclusao))]
        public object Item;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabEstabInfoEstabInclusao {
        public TIdeEstab ideEstab;
        public TDadosEstab dadosEstab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabEstabInfoEstabAlteracao {
        public TIdeEstab ideEstab;
        public TDadosEstab dadosEstab;
    }
    [XmlType(AnonymousType = true, Namespace = Ns.V)] public class eSocialEvtTabEstabInfoEstabExclusao {
        public TIdeEstab ideEstab;
    }
    [XmlType(Namespace = Ns.V)] public class TIdeEstab {
        public sbyte tpInsc;
        public string nrInsc;
        /// <summary>
        /// Here iniValid sits inside ideEstab, whereas S-1000 keeps it in idePeriodo; it is a plain
        /// string written as given.
        /// </summary>
        public string iniValid;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosEstab {
        public string cnaePrep;
        public TDadosEstabAliqGilrat aliqGilrat;
        public TDadosEstabInfoCaepf infoCaepf;
        public TDadosEstabInfoObra infoObra;
        public TDadosEstabInfoTrab infoTrab;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosEstabAliqGilrat {
        /// <summary>
        /// aliqRat is a string, while fap and aliqRatAjust are decimals written in invariant
        /// culture with their own scale; for example, 1.5000m goes out as 1.5000.
        /// </summary>
        public string aliqRat;
        public decimal fap;
        /// <summary>
        /// While this stays false, fap is omitted; setting fap alone does not change the output.
        /// </summary>
        [XmlIgnore] public bool fapSpecified;
        public decimal aliqRatAjust;
        [XmlIgnore] public bool aliqRatAjustSpecified;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosEstabInfoCaepf {
        /// <summary>
        /// tpCaepf has no Specified flag, so any infoCaepf that is present always carries it, as 0
        /// if unset.
        /// </summary>
        public sbyte tpCaepf;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosEstabInfoObra {
        public sbyte indSubstPatrObra;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosEstabInfoTrab {
        public sbyte regPt;
        /// <summary>
        /// Only regPt is optional here; infoApr is dropped when null, but when present its contApr
        /// is always written.
        /// </summary>
        [XmlIgnore] public bool regPtSpecified;
        public TDadosEstabInfoTrabInfoApr infoApr;
    }
    [XmlType(Namespace = Ns.V)] public class TDadosEstabInfoTrabInfoApr {
        public sbyte contApr;
    }
}
