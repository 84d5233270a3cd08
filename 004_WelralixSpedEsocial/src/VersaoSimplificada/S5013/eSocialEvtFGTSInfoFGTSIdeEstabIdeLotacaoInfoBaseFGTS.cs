namespace Welralix.Sped.Esocial.VersaoSimplificada.S5013 {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.2053.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.esocial.gov.br/schema/evt/evtFGTS/v_S_01_03_00")]
    public partial class eSocialEvtFGTSInfoFGTSIdeEstabIdeLotacaoInfoBaseFGTS {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("basePerApur")]
        public System.Collections.Generic.List<eSocialEvtFGTSInfoFGTSIdeEstabIdeLotacaoInfoBaseFGTSBasePerApur> basePerApur;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("infoBasePerAntE")]
        public System.Collections.Generic.List<eSocialEvtFGTSInfoFGTSIdeEstabIdeLotacaoInfoBaseFGTSInfoBasePerAntE> infoBasePerAntE;
    }
}
