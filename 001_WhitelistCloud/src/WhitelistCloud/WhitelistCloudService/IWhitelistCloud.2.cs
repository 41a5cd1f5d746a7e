#pragma warning disable 1591

namespace WhitelistCloud.WhitelistCloudService {
    
    
    // The operations of this contract are declared once, in IWhitelistCloud.cs.
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial interface IWhitelistCloud {
    }
}

#pragma warning restore 1591
