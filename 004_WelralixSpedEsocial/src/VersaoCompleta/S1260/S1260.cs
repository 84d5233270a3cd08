namespace Welralix.Sped.Esocial.VersaoCompleta.S1260 {

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtComProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtComProdInfoComProdIdeEstabelTpComerc {
        
        public sbyte indComerc;
        
        public decimal vrTotCom;

        [System.Xml.Serialization.XmlElementAttribute("ideAdquir")]
        public System.Collections.Generic.List<eSocialEvtComProdInfoComProdIdeEstabelTpComercIdeAdquir> ideAdquir;

        [System.Xml.Serialization.XmlElementAttribute("infoProcJud")]
        public System.Collections.Generic.List<eSocialEvtComProdInfoComProdIdeEstabelTpComercInfoProcJud> infoProcJud;
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtComProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtComProdInfoComProdIdeEstabelTpComercIdeAdquirNfs {
        
        public string serie;
        
        public string nrDocto;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dtEmisNF;
        
        public decimal vlrBruto;
        
        public decimal vrCPDescPR;
        
        public decimal vrRatDescPR;
        
        public decimal vrSenarDesc;
    }

    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtComProd/v02_05_00")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class eSocialEvtComProdInfoComProdIdeEstabelTpComercInfoProcJud {
        
        public sbyte tpProc;
        
        public string nrProc;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string codSusp;
        
        public decimal vrCPSusp;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vrCPSuspSpecified;
        
        public decimal vrRatSusp;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vrRatSuspSpecified;
        
        public decimal vrSenarSusp;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool vrSenarSuspSpecified;
    }
}
