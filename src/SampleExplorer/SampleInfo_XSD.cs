using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.ComponentModel;



[GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[SerializableAttribute()]
[DebuggerStepThroughAttribute()]
[DesignerCategoryAttribute("code")]
[XmlTypeAttribute(AnonymousType=true, Namespace="http://www.neurotechnology.com/SampleExplorer")]
[XmlRootAttribute(Namespace="http://www.neurotechnology.com/SampleExplorer", IsNullable=false)]
public class BrowseList {
    
    private BrowseListBrowseItem[] browseItemField;
    
    private string productNameField;
    
    private string documentationPathField;
    
    [XmlElementAttribute("BrowseItem")]
    public BrowseListBrowseItem[] BrowseItem {
        get {
            return this.browseItemField;
        }
        set {
            this.browseItemField = value;
        }
    }
    
    [XmlAttributeAttribute()]
    public string productName {
        get {
            return this.productNameField;
        }
        set {
            this.productNameField = value;
        }
    }
    
    [XmlAttributeAttribute()]
    public string documentationPath {
        get {
            return this.documentationPathField;
        }
        set {
            this.documentationPathField = value;
        }
    }
}

[GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[SerializableAttribute()]
[DebuggerStepThroughAttribute()]
[DesignerCategoryAttribute("code")]
[XmlTypeAttribute(AnonymousType=true, Namespace="http://www.neurotechnology.com/SampleExplorer")]
public class BrowseListBrowseItem {
    
    private string titleField;
    
    private string descriptionField;
    
    private BrowseListBrowseItemLink[] linkField;
    
    private string typeField;
    
    private string screenshotField;

    public BrowseListBrowseItem()
    {
	    this.screenshotField = "";
    }

    public string title {
        get {
            return this.titleField;
        }
        set {
            this.titleField = value;
        }
    }
    
    public string description {
        get {
            return this.descriptionField;
        }
        set {
            this.descriptionField = value;
        }
    }
    
    [XmlElementAttribute("link")]
    public BrowseListBrowseItemLink[] link {
        get {
            return this.linkField;
        }
        set {
            this.linkField = value;
        }
    }
    
    [XmlAttributeAttribute()]
    public string type {
        get {
            return this.typeField;
        }
        set {
            this.typeField = value;
        }
    }
    
    [XmlAttributeAttribute()]
    [DefaultValueAttribute("")]
    public string screenshot {
        get {
            return this.screenshotField;
        }
        set {
            this.screenshotField = value;
        }
    }
}

[GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[SerializableAttribute()]
[DebuggerStepThroughAttribute()]
[DesignerCategoryAttribute("code")]
[XmlTypeAttribute(AnonymousType=true, Namespace="http://www.neurotechnology.com/SampleExplorer")]
public class BrowseListBrowseItemLink {
    
    private string textField;
    
    private string filterField;
    
    private string hrefField;
    
    [XmlAttributeAttribute()]
    public string text {
        get {
            return this.textField;
        }
        set {
            this.textField = value;
        }
    }
    
    [XmlAttributeAttribute()]
    public string filter {
        get {
            return this.filterField;
        }
        set {
            this.filterField = value;
        }
    }
    
    [XmlAttributeAttribute()]
    public string href {
        get {
            return this.hrefField;
        }
        set {
            this.hrefField = value;
        }
    }
}

[GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[SerializableAttribute()]
[DebuggerStepThroughAttribute()]
[DesignerCategoryAttribute("code")]
[XmlTypeAttribute(AnonymousType=true, Namespace="http://www.neurotechnology.com/SampleExplorer")]
[XmlRootAttribute(Namespace="http://www.neurotechnology.com/SampleExplorer", IsNullable=false)]
public class sampleInfo {
    
    private string titleField;
    
    private string descriptionField;
    
    private sampleInfoTag[] tagField;
    
    public string title {
        get {
            return this.titleField;
        }
        set {
            this.titleField = value;
        }
    }
    
    public string description {
        get {
            return this.descriptionField;
        }
        set {
            this.descriptionField = value;
        }
    }
    
    [XmlElementAttribute("tag")]
    public sampleInfoTag[] tag {
        get {
            return this.tagField;
        }
        set {
            this.tagField = value;
        }
    }
}

[GeneratedCodeAttribute("xsd", "2.0.50727.42")]
[SerializableAttribute()]
[DebuggerStepThroughAttribute()]
[DesignerCategoryAttribute("code")]
[XmlTypeAttribute(AnonymousType=true, Namespace="http://www.neurotechnology.com/SampleExplorer")]
public class sampleInfoTag {
    
    private string valueField;
    
    [XmlTextAttribute()]
    public string Value {
        get {
            return this.valueField;
        }
        set {
            this.valueField = value;
        }
    }
}
