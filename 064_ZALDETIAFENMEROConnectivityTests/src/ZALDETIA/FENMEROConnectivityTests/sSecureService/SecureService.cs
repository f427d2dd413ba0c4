using System;
using System.Web.Services;
using System.Xml.Serialization;

namespace ZALDETIA.FENMEROConnectivityTests.sSecureService {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AddLockCompletedEventHandler(object sender, AddLockCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AddToEmailQueueCompletedEventHandler(object sender, AddToEmailQueueCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum AuthApplications {
        
        /// <remarks/>
        NotSpecified,
        
        /// <remarks/>
        CenterPoint,
        
        /// <remarks/>
        CalnoVio,
        
        /// <remarks/>
        ZalnoTix,
        
        /// <remarks/>
        BOMGenerator,
        
        /// <remarks/>
        PKTestHarness,
        
        /// <remarks/>
        CreateLocalDatabase,
        
        /// <remarks/>
        Autoloader,
        
        /// <remarks/>
        Upgrader,
        
        /// <remarks/>
        CacheManager,
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateMachineIDCompletedEventHandler(object sender, AuthenticateMachineIDCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateUserAppCompletedEventHandler(object sender, AuthenticateUserAppCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateUserAppVersionedCompletedEventHandler(object sender, AuthenticateUserAppVersionedCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateUserCompletedEventHandler(object sender, AuthenticateUserCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateUserSimple2CompletedEventHandler(object sender, AuthenticateUserSimple2CompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateUserSimple3CompletedEventHandler(object sender, AuthenticateUserSimple3CompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void AuthenticateUserSimpleCompletedEventHandler(object sender, AuthenticateUserSimpleCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CancelAppointmentCompletedEventHandler(object sender, CancelAppointmentCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CheckUserAccessToResourceSchedulesCompletedEventHandler(object sender, CheckUserAccessToResourceSchedulesCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CheckUserAvailabilityCompletedEventHandler(object sender, CheckUserAvailabilityCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CompleteAppointmentCompletedEventHandler(object sender, CompleteAppointmentCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum ContactType {
        
        /// <remarks/>
        NoAction,
        
        /// <remarks/>
        SendEmail,
        
        /// <remarks/>
        SendAppointment,
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void CreateUserClientCompletedEventHandler(object sender, CreateUserClientCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DealerCallBackNeedsQuestionCompletedEventHandler(object sender, DealerCallBackNeedsQuestionCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DealerCallBackSaveResponseCompletedEventHandler(object sender, DealerCallBackSaveResponseCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteAppointmentCompletedEventHandler(object sender, DeleteAppointmentCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteAttributeSignOffDisclaimerCompletedEventHandler(object sender, DeleteAttributeSignOffDisclaimerCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteInstallationChargesCompletedEventHandler(object sender, DeleteInstallationChargesCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteQuoteWFInfoCompletedEventHandler(object sender, DeleteQuoteWFInfoCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteResourceGroupCompletedEventHandler(object sender, DeleteResourceGroupCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteTaskCompletedEventHandler(object sender, DeleteTaskCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteTouchTimeCompletedEventHandler(object sender, DeleteTouchTimeCompletedEventArgs e);

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    public delegate void DeleteTouchTimePricingCompletedEventHandler(object sender, DeleteTouchTimePricingCompletedEventArgs e);
}
