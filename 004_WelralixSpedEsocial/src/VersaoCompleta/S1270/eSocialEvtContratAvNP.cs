namespace Welralix.Sped.Esocial.VersaoCompleta.S1270 {

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtContratAvNP/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtContratAvNP {
        
        public TIdeEveFopagMensal ideEvento;
        
        public TEmpregador ideEmpregador;
        
        [System.Xml.Serialization.XmlElementAttribute("remunAvNP")]
        public System.Collections.Generic.List<eSocialEvtContratAvNPRemunAvNP> remunAvNP;
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string Id;
    }
}
