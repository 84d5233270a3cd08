/*
 * Maps evtBasesTrab XML into objects through XmlSerializer. The root eSocial holds the event,
 * which holds ideEvento, an infoCpCalc array and infoCp. infoCp nests ideEstabLot groups, then
 * infoCategIncid entries, each with its own infoBaseCS and calcTerc arrays. Elements without a
 * matching field are skipped on reading, so a fuller document still loads into this subset.
 */
namespace Welralix.Sped.Esocial.VersaoSimplificada.S5001
{
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    [XmlRoot(Namespace = Ns.Evt, IsNullable = false)]
    public class eSocial
    {
        public eSocialEvtBasesTrab evtBasesTrab;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrab
    {
        public eSocialEvtBasesTrabIdeEvento ideEvento;
        /// <summary>
        /// XmlElement maps repeated infoCpCalc elements straight into this array, with no wrapper
        /// element.
        /// </summary>
        [XmlElement("infoCpCalc")] public eSocialEvtBasesTrabInfoCpCalc[] infoCpCalc;
        public eSocialEvtBasesTrabInfoCp infoCp;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabIdeEvento
    {
        public string perApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabInfoCpCalc
    {
        public string tpCR;
        /// <summary>
        /// A missing vrCpSeg or vrDescSeg reads as 0, which cannot be told apart from a sent 0,
        /// since neither field has a Specified flag.
        /// </summary>
        public decimal vrCpSeg;
        public decimal vrDescSeg;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabInfoCp
    {
        [XmlElement("ideEstabLot")] public eSocialEvtBasesTrabInfoCpIdeEstabLot[] ideEstabLot;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabInfoCpIdeEstabLot
    {
        public string codLotacao;
        [XmlElement("infoCategIncid")] public eSocialEvtBasesTrabInfoCpIdeEstabLotInfoCategIncid[] infoCategIncid;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabInfoCpIdeEstabLotInfoCategIncid
    {
        public string matricula;
        public string codCateg;
        [XmlElement("infoBaseCS")] public eSocialEvtBasesTrabInfoCpIdeEstabLotInfoCategIncidInfoBaseCS[] infoBaseCS;
        [XmlElement("calcTerc")] public eSocialEvtBasesTrabInfoCpIdeEstabLotInfoCategIncidCalcTerc[] calcTerc;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabInfoCpIdeEstabLotInfoCategIncidInfoBaseCS
    {
        /// <summary>
        /// ind13 and tpValor are parsed as integers, so text that is not a whole number fails the
        /// read.
        /// </summary>
        public int ind13;
        public int tpValor;
        public decimal valor;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabInfoCpIdeEstabLotInfoCategIncidCalcTerc
    {
        public string tpCR;
        public decimal vrCsSegTerc;
        public decimal vrDescTerc;
    }

    internal static class Ns
    {
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtBasesTrab/v_S_01_03_00";
    }
}
