/*
 * Maps evtIrrfBenef XML into objects. The event holds the period in ideEvento and, under
 * ideTrabalhador, one dmDev entry per repeated element, each listing its infoIR values. Elements
 * without a field here are skipped on reading.
 */
namespace Welralix.Sped.Esocial.VersaoSimplificada.S5002
{
    using System.Xml.Serialization;

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    [XmlRoot(Namespace = Ns.Evt, IsNullable = false)]
    public class eSocial
    {
        public eSocialEvtIrrfBenef evtIrrfBenef;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenef
    {
        public eSocialEvtIrrfBenefIdeEvento ideEvento;
        public eSocialEvtIrrfBenefIdeTrabalhador ideTrabalhador;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefIdeEvento
    {
        public string perApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefIdeTrabalhador
    {
        /// <summary>
        /// Repeated dmDev elements fill this array directly; there is no wrapping element.
        /// </summary>
        [XmlElement("dmDev")] public eSocialEvtIrrfBenefIdeTrabalhadorDmDev[] dmDev;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefIdeTrabalhadorDmDev
    {
        public string codCateg;
        [XmlElement("infoIR")] public eSocialEvtIrrfBenefIdeTrabalhadorDmDevInfoIR[] infoIR;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefIdeTrabalhadorDmDevInfoIR
    {
        public string tpInfoIR;
        /// <summary>
        /// valor is parsed with a dot as the decimal separator and reads as 0 if the element is
        /// absent.
        /// </summary>
        public decimal valor;
    }

    internal static class Ns
    {
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtIrrfBenef/v_S_01_03_00";
    }
}
