namespace Welralix.Sped.Esocial.VersaoCompleta.S1280 {

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtInfoComplPer/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtInfoComplPer {
        
        public TIdeEveFopag ideEvento;
        
        public TEmpregador ideEmpregador;
        
        public eSocialEvtInfoComplPerInfoSubstPatr infoSubstPatr;

        [System.Xml.Serialization.XmlElementAttribute("infoSubstPatrOpPort")]
        public System.Collections.Generic.List<eSocialEvtInfoComplPerInfoSubstPatrOpPort> infoSubstPatrOpPort;
        
        public eSocialEvtInfoComplPerInfoAtivConcom infoAtivConcom;
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="ID")]
        public string Id;
    }
}
