/*
 * Binds the evtBasesTrab document to objects. The eSocial root holds evtBasesTrab, whose ideEvento
 * and ideTrabalhador each carry one string element. Every type is anonymous and bound to the
 * Ns.Evt constant declared at the end, so element names come from the field names and every
 * element shares that one namespace.
 */
namespace Welralix.Sped.Esocial.VersaoCompleta.S5001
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
        public eSocialEvtBasesTrabIdeTrabalhador ideTrabalhador;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabIdeEvento
    {
        public string nrRecArqBase;
    }

    [XmlType(AnonymousType = true, Namespace = Ns.Evt)]
    public class eSocialEvtBasesTrabIdeTrabalhador
    {
        public string cpfTrab;
    }

    internal static class Ns
    {
        public const string Evt = "http://www.esocial.gov.br/schema/evt/evtBasesTrab/v02_05_00";
    }
}
