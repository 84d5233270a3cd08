/*
 * Binds the evtIrrfBenef document to objects. Under the eSocial root, evtIrrfBenef holds the
 * ideEvento and ideTrabalhador strings and then repeated infoIrrf entries. Each entry carries
 * codCateg, repeated basesIrrf values and repeated irrf amounts. The nesting of the classes
 * mirrors the nesting of the elements, and all of them live in the Ns.Evt namespace.
 */
namespace Welralix.Sped.Esocial.VersaoCompleta.S5002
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
        /// <summary>
        /// XmlElement on the array makes each infoIrrf a direct sibling element with no wrapper,
        /// and a null array writes none; on reading, the repeated elements are collected back into
        /// the array.
        /// </summary>
        [XmlElement("infoIrrf")] public eSocialEvtIrrfBenefInfoIrrf[] infoIrrf;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefIdeEvento
    {
        public string nrRecArqBase;
        public string perApur;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefIdeTrabalhador
    {
        public string cpfTrab;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefInfoIrrf
    {
        public string codCateg;
        [XmlElement("basesIrrf")] public eSocialEvtIrrfBenefInfoIrrfBasesIrrf[] basesIrrf;
        [XmlElement("irrf")] public eSocialEvtIrrfBenefInfoIrrfIrrf[] irrf;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefInfoIrrfBasesIrrf
    {
        /// <summary>
        /// tpValor and valor are value types without Specified flags, so both are always written,
        /// as 0 when unset, and the decimal goes out as invariant number text such as 1500.75.
        /// </summary>
        public int tpValor;
        public decimal valor;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtIrrfBenefInfoIrrfIrrf
    {
        public string tpCR;
        public decimal vrIrrfDesc;
    }

    internal static class Ns
    {
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtIrrfBenef/v02_05_00";
    }
}
