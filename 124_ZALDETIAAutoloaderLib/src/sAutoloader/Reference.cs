#pragma warning disable 1591

namespace ZALDETIA.AutoloaderLib.sAutoloader {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AddDownloadInfoCompletedEventHandler(object sender, AddDownloadInfoCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AddMachineInfo2CompletedEventHandler(object sender, AddMachineInfo2CompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AddMachineInfoCompletedEventHandler(object sender, AddMachineInfoCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AddMachineInfoWithParamsCompletedEventHandler(object sender, AddMachineInfoWithParamsCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AreFilesExistCompletedEventHandler(object sender, AreFilesExistCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AutoloaderUpdaterGetFileChunkNCompress3CompletedEventHandler(object sender, AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AutoloaderUpdaterGetTotalFileChunkCompletedEventHandler(object sender, AutoloaderUpdaterGetTotalFileChunkCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void BandwidthTestCompletedEventHandler(object sender, BandwidthTestCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CanAutoloaderDownloadCompletedEventHandler(object sender, CanAutoloaderDownloadCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CanAutoloaderDownloadImprovedCompletedEventHandler(object sender, CanAutoloaderDownloadImprovedCompletedEventArgs e);
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CheckBrandedDatabaseUpdateCompletedEventHandler(object sender, CheckBrandedDatabaseUpdateCompletedEventArgs e);
}

#pragma warning restore 1591
