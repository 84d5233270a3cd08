namespace Welralix.Sped.Esocial.VersaoSimplificada.S8299 {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtBaixa/v_S_01_03_00")]
    public partial class eSocialEvtBaixaInfoBaixa {
        
        /// <remarks/>
        public string mtvDeslig;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dtDeslig;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dtProjFimAPI;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool dtProjFimAPISpecified;
        
        /// <remarks/>
        public string nrProcTrab;
        
        /// <remarks/>
        public string observacao;
    }
}
