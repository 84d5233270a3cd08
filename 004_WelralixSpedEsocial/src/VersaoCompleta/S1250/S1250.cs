namespace Welralix.Sped.Esocial.VersaoCompleta.S1250 {

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtAqProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquis {

        [System.Xml.Serialization.XmlElementAttribute("ideProdutor")]
        public System.Collections.Generic.List<eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisIdeProdutor> ideProdutor;

        [System.Xml.Serialization.XmlElementAttribute("infoProcJ")]
        public System.Collections.Generic.List<eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisInfoProcJ> infoProcJ;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public sbyte indAquis;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vlrTotAquis;
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtAqProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisIdeProdutor {

        [System.Xml.Serialization.XmlElementAttribute("nfs")]
        public System.Collections.Generic.List<eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisIdeProdutorNfs> nfs;

        [System.Xml.Serialization.XmlElementAttribute("infoProcJud")]
        public System.Collections.Generic.List<eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisIdeProdutorInfoProcJud> infoProcJud;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public sbyte tpInscProd;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nrInscProd;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vlrBruto;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrCPDescPR;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrRatDescPR;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrSenarDesc;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public sbyte indOpcCP;
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtAqProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisIdeProdutorNfs {
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string serie;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nrDocto;
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="date")]
        public System.DateTime dtEmisNF;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vlrBruto;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrCPDescPR;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrRatDescPR;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrSenarDesc;
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtAqProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisIdeProdutorInfoProcJud {
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nrProcJud;
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string codSusp;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrCPNRet;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrRatNRet;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrSenarNRet;
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtAqProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtAqProdInfoAquisProdIdeEstabAdquirTpAquisInfoProcJ {
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nrProcJud;
        
        [System.Xml.Serialization.XmlAttributeAttribute(DataType="integer")]
        public string codSusp;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrCPNRet;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrRatNRet;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public decimal vrSenarNRet;
    }
}
