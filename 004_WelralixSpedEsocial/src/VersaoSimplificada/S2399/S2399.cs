// S-1.3 layout classes of evtTSVTermino (xsd.exe style), with only the members the event generator fills.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Welralix.Sped.Esocial.VersaoSimplificada.S2399
{
    /// <summary>
    /// Binds every type here to the evtTSVTermino namespace.
    /// </summary>
    static class Ns { internal const string Uri = "http://www.esocial.gov.br/schema/evt/evtTSVTermino/v_S_01_03_00"; }

    [XmlType(AnonymousType = true, Namespace = Ns.Uri), XmlRoot(Namespace = Ns.Uri, IsNullable = false)]
    public class eSocial { public eSocialEvtTSVTermino evtTSVTermino; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVTermino
    {
        public T_ideEvento_trab_indGuia ideEvento; public T_ideEmpregador ideEmpregador;
        public T_ideTrabSemVinculo ideTrabSemVinculo; public eSocialEvtTSVTerminoInfoTSVTermino infoTSVTermino;
        [XmlAttribute(DataType = "ID")] public string Id;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEvento_trab_indGuia
    {
        /// <summary>
        /// nrRecibo is left out when null. indRetif, tpAmb and procEmi are always written, as 0 if
        /// unset.
        /// </summary>
        public sbyte indRetif; public string nrRecibo; public sbyte tpAmb, procEmi; public string verProc;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_ideEmpregador { public sbyte tpInsc; public string nrInsc; }
    [XmlType(Namespace = Ns.Uri)] public class T_ideTrabSemVinculo { public string cpfTrab, matricula, codCateg; }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVTerminoInfoTSVTermino
    {
        /// <summary>
        /// pensAlim has no Specified flag here and is always written. vrAlim is written only when
        /// vrAlimSpecified is true.
        /// </summary>
        [XmlElement(DataType = "date")] public DateTime dtTerm; public string mtvDesligTSV; public sbyte pensAlim;
        public decimal vrAlim; [XmlIgnore] public bool vrAlimSpecified;
        public eSocialEvtTSVTerminoInfoTSVTerminoVerbasResc verbasResc;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasResc
    {
        /// <summary>
        /// Each dmDev entry becomes its own dmDev element, with no wrapper. infoMV is left out when
        /// null.
        /// </summary>
        [XmlElement] public List<eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev> dmDev; public T_infoMV infoMV;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev
    {
        public string ideDmDev;
        /// <summary>
        /// ideEstabLot entries are also written as repeated elements directly under dmDev.
        /// </summary>
        [XmlElement] public List<eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot> ideEstabLot;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot
    {
        public sbyte tpInsc; public string nrInsc, codLotacao;
        [XmlElement] public List<eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas> detVerbas;
        /// <summary>
        /// infoSimples is written after the detVerbas elements, and only when it is not null.
        /// </summary>
        public T_infoSimples infoSimples;
    }
    [XmlType(Namespace = Ns.Uri)] public class eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas
    {
        /// <summary>
        /// qtdRubr and indApurIR depend on their Specified flags. codRubr and ideTabRubr are
        /// dropped when null, and vrRubr is always written.
        /// </summary>
        public string codRubr, ideTabRubr; public decimal qtdRubr; [XmlIgnore] public bool qtdRubrSpecified;
        public decimal vrRubr; public sbyte indApurIR; [XmlIgnore] public bool indApurIRSpecified;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoSimples { public sbyte indSimples; }
    [XmlType(Namespace = Ns.Uri)] public class T_infoMV
    {
        /// <summary>
        /// indMV is always written. Each remunOutrEmpr entry then becomes one repeated element
        /// after it.
        /// </summary>
        public sbyte indMV; [XmlElement] public List<T_infoMVRemunOutrEmpr> remunOutrEmpr;
    }
    [XmlType(Namespace = Ns.Uri)] public class T_infoMVRemunOutrEmpr
    {
        /// <summary>
        /// vlrRemunOE is always written, with a dot as the decimal separator.
        /// </summary>
        public sbyte tpInsc; public string nrInsc, codCateg; public decimal vlrRemunOE;
    }
}
