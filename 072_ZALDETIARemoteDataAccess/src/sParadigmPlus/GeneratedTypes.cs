// Completion delegates and event arguments of the sParadigmPlus web-service proxy's asynchronous calls, in the form the
// proxy generator gives them, and the SOAP header class that carries the session ID (the proxy's generated
// reference file that held them is missing).
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using System;
    using System.ComponentModel;

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ZALDETIASoapHeader : System.Web.Services.Protocols.SoapHeader {
        public string SessionID;
    }

    /// <summary>
    /// AddLockCompletedEventHandler is a delegate whose handler gets the sender as object and an
    /// AddLockCompletedEventArgs. Parameter contravariance also lets you bind a method whose second
    /// parameter is AsyncCompletedEventArgs or plain EventArgs. A method that expects any other
    /// derived args type will not bind.
    /// </summary>
    public delegate void AddLockCompletedEventHandler(object sender, AddLockCompletedEventArgs e);
    /// <summary>
    /// The constructor passes the exception, the cancelled flag and the caller's state object on to
    /// AsyncCompletedEventArgs. Error is null when there is no failure, Cancelled gives the flag,
    /// and UserState returns the state object. Because the constructor is internal, an assembly
    /// without friend access can neither create an instance nor derive a class from this one.
    /// </summary>
    public class AddLockCompletedEventArgs : AsyncCompletedEventArgs { internal AddLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Invoking this multicast delegate runs its handlers in the order they were added. If one
    /// handler throws, the handlers after it in the list do not run for that invocation.
    /// </summary>
    public delegate void AddToEmailQueueCompletedEventHandler(object sender, AddToEmailQueueCompletedEventArgs e);
    /// <summary>
    /// Nothing in this class calls the protected RaiseExceptionIfNecessary of the base class. A
    /// handler learns that the AddToEmailQueue completion failed or was cancelled only by reading
    /// Error and Cancelled itself.
    /// </summary>
    public class AddToEmailQueueCompletedEventArgs : AsyncCompletedEventArgs { internal AddToEmailQueueCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The sender arrives typed as object, so a handler has to cast it to reach the object that
    /// raised the completion. The second parameter must be AuthenticateMachineIDCompletedEventArgs
    /// or one of its base types.
    /// </summary>
    public delegate void AuthenticateMachineIDCompletedEventHandler(object sender, AuthenticateMachineIDCompletedEventArgs e);
    /// <summary>
    /// The constructor accepts a non-null exception and a true cancelled flag together, and the
    /// base class stores the two separately. A handler should therefore test Error and Cancelled
    /// one by one rather than infer one from the other.
    /// </summary>
    public class AuthenticateMachineIDCompletedEventArgs : AsyncCompletedEventArgs { internal AuthenticateMachineIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes the base AsyncCompletedEventArgs and has no derived args type. A handler
    /// of the AuthenticateUser completion sees only Error, Cancelled and UserState.
    /// </summary>
    public delegate void AuthenticateUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Its signature matches the delegate above, but the two are distinct delegate types. An
    /// instance of one cannot be assigned to a variable of the other unless it is wrapped, for
    /// example new AuthenticateUserAppCompletedEventHandler(other.Invoke).
    /// </summary>
    public delegate void AuthenticateUserAppCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// A method written for the base-args AuthenticateUserApp delegate also binds here, because
    /// AuthenticateUserAppVersionedCompletedEventArgs derives from AsyncCompletedEventArgs. The
    /// reverse does not hold: a method typed for the Versioned args cannot bind to the base-args
    /// delegate.
    /// </summary>
    public delegate void AuthenticateUserAppVersionedCompletedEventHandler(object sender, AuthenticateUserAppVersionedCompletedEventArgs e);
    /// <summary>
    /// The class declares nothing but its constructor, so an instance exposes exactly what
    /// AsyncCompletedEventArgs exposes. Its distinct type is what ties it to the
    /// AuthenticateUserAppVersioned delegate.
    /// </summary>
    public class AuthenticateUserAppVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal AuthenticateUserAppVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Like the AuthenticateUser and AuthenticateUserApp delegates above, this one takes the base
    /// args. One method with an (object, AsyncCompletedEventArgs) signature can therefore be
    /// attached to all three.
    /// </summary>
    public delegate void AuthenticateUserSimpleCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Unlike AuthenticateUserSimpleCompletedEventHandler just above, this delegate needs its own
    /// args type. A method declared with AuthenticateUserSimple2CompletedEventArgs fits only here,
    /// while a base-args method fits both.
    /// </summary>
    public delegate void AuthenticateUserSimple2CompletedEventHandler(object sender, AuthenticateUserSimple2CompletedEventArgs e);
    /// <summary>
    /// The base class stores userState and returns it through UserState. When several completions
    /// of this kind can be outstanding, a distinct state object for each lets a shared handler tell
    /// them apart.
    /// </summary>
    public class AuthenticateUserSimple2CompletedEventArgs : AsyncCompletedEventArgs { internal AuthenticateUserSimple2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args again. A method written for the AuthenticateUserSimple2
    /// delegate cannot bind here unless its second parameter is AsyncCompletedEventArgs or
    /// EventArgs.
    /// </summary>
    public delegate void AuthenticateUserSimple3CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// An event or field of this delegate type holds null while it has no subscribers. Invoking it
    /// directly in that state throws NullReferenceException.
    /// </summary>
    public delegate void CancelAppointmentCompletedEventHandler(object sender, CancelAppointmentCompletedEventArgs e);
    /// <summary>
    /// Neither this class nor AsyncCompletedEventArgs has a setter for Error, Cancelled or
    /// UserState. The values fixed by the constructor are therefore the ones that every subscriber
    /// of a given invocation sees.
    /// </summary>
    public class CancelAppointmentCompletedEventArgs : AsyncCompletedEventArgs { internal CancelAppointmentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Removing a handler with -= takes out the last matching entry in the invocation list. A
    /// method that was added twice is still subscribed once after a single removal.
    /// </summary>
    public delegate void CheckUserAccessToResourceSchedulesCompletedEventHandler(object sender, CheckUserAccessToResourceSchedulesCompletedEventArgs e);
    /// <summary>
    /// AsyncCompletedEventArgs derives from EventArgs, so an instance of this class can be passed
    /// wherever EventArgs is expected, such as to a method with the common (object, EventArgs)
    /// shape.
    /// </summary>
    public class CheckUserAccessToResourceSchedulesCompletedEventArgs : AsyncCompletedEventArgs { internal CheckUserAccessToResourceSchedulesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// If you attach a lambda such as (s, e) =&gt; ..., the compiler infers e as
    /// CheckUserAvailabilityCompletedEventArgs. The body can then read the base properties without
    /// a cast.
    /// </summary>
    public delegate void CheckUserAvailabilityCompletedEventHandler(object sender, CheckUserAvailabilityCompletedEventArgs e);
    /// <summary>
    /// Error returns the exception handed to the constructor, so its type and message are whatever
    /// the completing code passed. Error being null does not mean success when Cancelled is true.
    /// </summary>
    public class CheckUserAvailabilityCompletedEventArgs : AsyncCompletedEventArgs { internal CheckUserAvailabilityCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Adding a handler with += goes through Delegate.Combine, which returns the other operand when
    /// one side is null. Subscribing to an empty event therefore needs no special case.
    /// </summary>
    public delegate void CompleteAppointmentCompletedEventHandler(object sender, CompleteAppointmentCompletedEventArgs e);
    /// <summary>
    /// The internal constructor takes results, exception, cancelled and userState in that order.
    /// The last three are forwarded in the order the base constructor declares them.
    /// </summary>
    public class CompleteAppointmentCompletedEventArgs : AsyncCompletedEventArgs { internal CompleteAppointmentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler bound here runs on whatever thread invokes the delegate. Invoking a delegate does
    /// not move the call onto a UI thread or any other thread.
    /// </summary>
    public delegate void CreateUserClientCompletedEventHandler(object sender, CreateUserClientCompletedEventArgs e);
    /// <summary>
    /// Reading Error, Cancelled or UserState does not change the instance. Several handlers of one
    /// completion can read them in any order.
    /// </summary>
    public class CreateUserClientCompletedEventArgs : AsyncCompletedEventArgs { internal CreateUserClientCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The delegate is declared directly in the namespace, not inside a class. Other code names it
    /// through its namespace or a using directive for that namespace.
    /// </summary>
    public delegate void DealerCallBackNeedsQuestionCompletedEventHandler(object sender, DealerCallBackNeedsQuestionCompletedEventArgs e);
    /// <summary>
    /// The constructor does not check its arguments. A null exception with cancelled set to false
    /// is the ordinary successful completion as far as the base properties go.
    /// </summary>
    public class DealerCallBackNeedsQuestionCompletedEventArgs : AsyncCompletedEventArgs { internal DealerCallBackNeedsQuestionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The compiler gives this delegate Invoke, BeginInvoke and EndInvoke methods that match its
    /// signature. On .NET Core and later, BeginInvoke throws PlatformNotSupportedException, so
    /// Invoke is the call that works on every runtime.
    /// </summary>
    public delegate void DealerCallBackSaveResponseCompletedEventHandler(object sender, DealerCallBackSaveResponseCompletedEventArgs e);
    /// <summary>
    /// This class is distinct from DealerCallBackNeedsQuestionCompletedEventArgs above, although
    /// both declare the same constructor. A method typed for one cannot handle the other's
    /// delegate.
    /// </summary>
    public class DealerCallBackSaveResponseCompletedEventArgs : AsyncCompletedEventArgs { internal DealerCallBackSaveResponseCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Two instances of this delegate are equal when their invocation lists match target by target
    /// and method by method. The -= operator relies on this to find the entry to remove.
    /// </summary>
    public delegate void DeleteAppointmentCompletedEventHandler(object sender, DeleteAppointmentCompletedEventArgs e);
    /// <summary>
    /// The base class accepts a null userState, and UserState then returns null. A handler that
    /// keys on the state object has to allow for that case.
    /// </summary>
    public class DeleteAppointmentCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteAppointmentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args. A handler of the DeleteAttributeSignOffDisclaimer completion
    /// gets nothing beyond Error, Cancelled and UserState, and this namespace has no derived args
    /// type for it.
    /// </summary>
    public delegate void DeleteAttributeSignOffDisclaimerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate needs DeleteInstallationChargesCompletedEventArgs. Through contravariance, a
    /// method with the base-args signature used by the DeleteAttributeSignOffDisclaimer delegate
    /// binds here as well.
    /// </summary>
    public delegate void DeleteInstallationChargesCompletedEventHandler(object sender, DeleteInstallationChargesCompletedEventArgs e);
    /// <summary>
    /// The class holds no state of its own. Two instances built with the same exception, flag and
    /// state object differ to a handler only by reference identity.
    /// </summary>
    public class DeleteInstallationChargesCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteInstallationChargesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// You can bind a static method as well as an instance method. For a static method, the
    /// delegate's Target property is null.
    /// </summary>
    public delegate void DeleteQuoteWFInfoCompletedEventHandler(object sender, DeleteQuoteWFInfoCompletedEventArgs e);
    /// <summary>
    /// Cancelled true with a null exception is a cancellation without a failure. A handler that
    /// tests only whether Error is null would take that case for success.
    /// </summary>
    public class DeleteQuoteWFInfoCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteQuoteWFInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Delegate types are sealed, so nothing can extend this one. Variance conversions apply only
    /// to generic delegate types, never to a non-generic declaration like this.
    /// </summary>
    public delegate void DeleteResourceGroupCompletedEventHandler(object sender, DeleteResourceGroupCompletedEventArgs e);
    /// <summary>
    /// The class is not sealed, but its only constructor is internal. Any subclass must therefore
    /// live in this assembly or in one of its friend assemblies.
    /// </summary>
    public class DeleteResourceGroupCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteResourceGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Subscribing the same method on two different target objects creates two separate entries in
    /// the list. Both of them run when the delegate is invoked.
    /// </summary>
    public delegate void DeleteTaskCompletedEventHandler(object sender, DeleteTaskCompletedEventArgs e);
    /// <summary>
    /// The base constructor stores the exception without throwing it. Building an instance that
    /// records a failure does not raise that failure at this point.
    /// </summary>
    public class DeleteTaskCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteTaskCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of three delegates that share the DeleteTouchTime stem, and each has its
    /// own args type. One handler can serve all three only if its second parameter is
    /// AsyncCompletedEventArgs or one of its bases.
    /// </summary>
    public delegate void DeleteTouchTimeCompletedEventHandler(object sender, DeleteTouchTimeCompletedEventArgs e);
    /// <summary>
    /// Error returns the exception object that was passed in, unwrapped. A handler can therefore
    /// type-test it directly, for example against SoapException.
    /// </summary>
    public class DeleteTouchTimeCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteTouchTimeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the second DeleteTouchTime-stem delegate. A lambda bound to it gets e typed as
    /// DeleteTouchTimePricingCompletedEventArgs, which is a different type from the args of the
    /// delegate above.
    /// </summary>
    public delegate void DeleteTouchTimePricingCompletedEventHandler(object sender, DeleteTouchTimePricingCompletedEventArgs e);
    /// <summary>
    /// Checking e.Cancelled before e.Error lets a handler tell a cancelled DeleteTouchTimePricing
    /// completion apart from a failed one.
    /// </summary>
    public class DeleteTouchTimePricingCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteTouchTimePricingCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the third delegate of the DeleteTouchTime group. Its invocation list is immutable:
    /// += and -= store a new delegate instead of changing the old one. A copy read before invoking
    /// is therefore not affected by later subscriptions.
    /// </summary>
    public delegate void DeleteTouchTimeRelationshipsCompletedEventHandler(object sender, DeleteTouchTimeRelationshipsCompletedEventArgs e);
    /// <summary>
    /// Nothing in an instance changes after construction. A handler can keep a reference to the
    /// instance and read it again later.
    /// </summary>
    public class DeleteTouchTimeRelationshipsCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteTouchTimeRelationshipsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetInvocationList on a combined instance returns the subscribers as an array in call order.
    /// A raiser can then call each one separately and catch exceptions per handler.
    /// </summary>
    public delegate void DeleteWorkflowCompletedEventHandler(object sender, DeleteWorkflowCompletedEventArgs e);
    /// <summary>
    /// When Error is non-null and Cancelled is false, this args object records a failed
    /// DeleteWorkflow completion.
    /// </summary>
    public class DeleteWorkflowCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteWorkflowCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from DeleteWorkflowCompletedEventHandler above. A method typed for
    /// DeleteWorkflowCompletedEventArgs cannot subscribe here.
    /// </summary>
    public delegate void DeleteWorkflowGroupCompletedEventHandler(object sender, DeleteWorkflowGroupCompletedEventArgs e);
    /// <summary>
    /// This class has the same constructor as DeleteWorkflowCompletedEventArgs, but neither class
    /// derives from the other. An instance of one is not an instance of the other.
    /// </summary>
    public class DeleteWorkflowGroupCompletedEventArgs : AsyncCompletedEventArgs { internal DeleteWorkflowGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method group whose parameter types match converts implicitly to this delegate. Writing +=
    /// MethodName needs no explicit new expression.
    /// </summary>
    public delegate void FillHistoricalServiceTableCompletedEventHandler(object sender, FillHistoricalServiceTableCompletedEventArgs e);
    /// <summary>
    /// UserState is typed object, so a handler casts it back to the type the caller supplied. A
    /// cast to the wrong type throws InvalidCastException.
    /// </summary>
    public class FillHistoricalServiceTableCompletedEventArgs : AsyncCompletedEventArgs { internal FillHistoricalServiceTableCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate pairs with FillUserDataVersionedCompletedEventHandler below, and the two take
    /// different args types. Each needs its own handler unless the handler is declared with a
    /// shared base args type.
    /// </summary>
    public delegate void FillUserDataCompletedEventHandler(object sender, FillUserDataCompletedEventArgs e);
    /// <summary>
    /// Under the base-class contract, a non-null Error means the FillUserData completion did not
    /// finish normally. A handler should test it before acting on anything else.
    /// </summary>
    public class FillUserDataCompletedEventArgs : AsyncCompletedEventArgs { internal FillUserDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for FillUserDataCompletedEventArgs does not bind here.
    /// FillUserDataVersionedCompletedEventArgs is a sibling of that class, not a subclass.
    /// </summary>
    public delegate void FillUserDataVersionedCompletedEventHandler(object sender, FillUserDataVersionedCompletedEventArgs e);
    /// <summary>
    /// The compiler takes a lambda's args type from the delegate it is attached to. The same lambda
    /// text therefore gets this class here and FillUserDataCompletedEventArgs on the delegate
    /// above.
    /// </summary>
    public class FillUserDataVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal FillUserDataVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A lambda attached with += cannot be removed with -= by writing a second, textually identical
    /// lambda. The two are separate delegate instances over different methods.
    /// </summary>
    public delegate void FindWorkflowCompletedEventHandler(object sender, FindWorkflowCompletedEventArgs e);
    /// <summary>
    /// The exception passed in can be of any type derived from Exception. The base class neither
    /// restricts nor wraps it.
    /// </summary>
    public class FindWorkflowCompletedEventArgs : AsyncCompletedEventArgs { internal FindWorkflowCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Because sender is typed object, one handler method can serve completions raised by several
    /// objects and tell them apart by comparing sender.
    /// </summary>
    public delegate void GetAccessoryManagementCompletedEventHandler(object sender, GetAccessoryManagementCompletedEventArgs e);
    /// <summary>
    /// The class derives directly from AsyncCompletedEventArgs, which derives from EventArgs. No
    /// intermediate class is shared by the args types in this namespace.
    /// </summary>
    public class GetAccessoryManagementCompletedEventArgs : AsyncCompletedEventArgs { internal GetAccessoryManagementCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Invoking the delegate runs its handlers synchronously on the caller's thread. A slow handler
    /// delays every handler after it in the list.
    /// </summary>
    public delegate void GetAllCenterpointViewsCompletedEventHandler(object sender, GetAllCenterpointViewsCompletedEventArgs e);
    /// <summary>
    /// Storing the exception does not throw it; it reaches code only through Error. A handler that
    /// wants a failure to propagate must rethrow or report it itself.
    /// </summary>
    public class GetAllCenterpointViewsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllCenterpointViewsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base AsyncCompletedEventArgs. A handler of the GetAllCustomerPriceItems
    /// completion gets no derived type and reads the outcome from Error and Cancelled.
    /// </summary>
    public delegate void GetAllCustomerPriceItemsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The signature matches the delegate above, so one method can be attached to both. A delegate
    /// instance of one type still cannot be stored in an event of the other.
    /// </summary>
    public delegate void GetAllLocalizationsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate needs GetAllMessageOfTheDayCompletedEventArgs. Attaching a method whose second
    /// parameter is, for example, GetAllPricingProfilesCompletedEventArgs fails to compile.
    /// </summary>
    public delegate void GetAllMessageOfTheDayCompletedEventHandler(object sender, GetAllMessageOfTheDayCompletedEventArgs e);
    /// <summary>
    /// The type is public but its constructor is internal. Outside code can name the type in
    /// handler signatures and inspect instances, but cannot create them.
    /// </summary>
    public class GetAllMessageOfTheDayCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllMessageOfTheDayCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A null-conditional call such as handler?.Invoke(this, e) reads the delegate reference once.
    /// That avoids a race between the null test and the call.
    /// </summary>
    public delegate void GetAllPricingProfilesCompletedEventHandler(object sender, GetAllPricingProfilesCompletedEventArgs e);
    /// <summary>
    /// For a single invocation, every subscriber receives this same instance. What one handler
    /// reads, the next reads too.
    /// </summary>
    public class GetAllPricingProfilesCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllPricingProfilesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Each GetAll* delegate in this group takes its own args type. Because they all share the
    /// (object, args) shape, one helper method with an AsyncCompletedEventArgs parameter can serve
    /// all of them.
    /// </summary>
    public delegate void GetAllQuoteWFInfosCompletedEventHandler(object sender, GetAllQuoteWFInfosCompletedEventArgs e);
    /// <summary>
    /// The class adds no members, so a shared handler that pattern-matches on this type learns
    /// mainly which completion it is looking at.
    /// </summary>
    public class GetAllQuoteWFInfosCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllQuoteWFInfosCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// On a bound instance, Target and Method identify the subscribed handler. Method is the
    /// handler method itself, not the delegate's Invoke.
    /// </summary>
    public delegate void GetAllReportsCompletedEventHandler(object sender, GetAllReportsCompletedEventArgs e);
    /// <summary>
    /// The base class keeps the exception and the cancelled flag as separate values. The
    /// constructor accepts any combination, including both being set.
    /// </summary>
    public class GetAllReportsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllReportsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// An exception that escapes a handler propagates to the code that invoked the delegate.
    /// </summary>
    public delegate void GetAllTasksCompletedEventHandler(object sender, GetAllTasksCompletedEventArgs e);
    /// <summary>
    /// Whatever the caller passed as userState, such as a string or a boxed number, comes back
    /// through UserState typed as object.
    /// </summary>
    public class GetAllTasksCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllTasksCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The args parameter is a reference type, so invoking with null compiles. A handler that reads
    /// e would then throw NullReferenceException.
    /// </summary>
    public delegate void GetAllTouchTimeDataCompletedEventHandler(object sender, GetAllTouchTimeDataCompletedEventArgs e);
    /// <summary>
    /// Error stays null unless the completing code passes an exception to the constructor.
    /// </summary>
    public class GetAllTouchTimeDataCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllTouchTimeDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Each += on an event of this type adds another entry. Subscribing the same handler again on
    /// every setup call multiplies how often it runs.
    /// </summary>
    public delegate void GetAllTouchTimeRelationshipsCompletedEventHandler(object sender, GetAllTouchTimeRelationshipsCompletedEventArgs e);
    /// <summary>
    /// This class has the same constructor as GetAllTouchTimeDataCompletedEventArgs above but is a
    /// separate class. No conversion exists between the two.
    /// </summary>
    public class GetAllTouchTimeRelationshipsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllTouchTimeRelationshipsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the third delegate in the GetAllTouchTime* run. Each of the three needs a handler
    /// typed for its own args or for a common base type.
    /// </summary>
    public delegate void GetAllTouchTimesCompletedEventHandler(object sender, GetAllTouchTimesCompletedEventArgs e);
    /// <summary>
    /// An instance holds no resources and needs no disposal. It can be kept after the handler
    /// returns.
    /// </summary>
    public class GetAllTouchTimesCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllTouchTimesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The Invoke method has the same signature as the delegate, so d(sender, e) and
    /// d.Invoke(sender, e) make the same call.
    /// </summary>
    public delegate void GetAllUsersCompletedEventHandler(object sender, GetAllUsersCompletedEventArgs e);
    /// <summary>
    /// The constructor's last three arguments reach the base unchanged, in the base constructor's
    /// order: exception, then cancelled, then userState.
    /// </summary>
    public class GetAllUsersCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllUsersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Through parameter contravariance, one method taking (object, EventArgs) can subscribe here
    /// and to every other delegate declared in this namespace. Each of them takes
    /// AsyncCompletedEventArgs or a type derived from it.
    /// </summary>
    public delegate void GetAllWarrantiesCompletedEventHandler(object sender, GetAllWarrantiesCompletedEventArgs e);
    /// <summary>
    /// A handler that keeps e for later still has to test Error first. The base class gives no
    /// other sign of failure.
    /// </summary>
    public class GetAllWarrantiesCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllWarrantiesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetAllWarrantiesCompletedEventHandler despite the similar
    /// name. The two cannot replace each other in an event declaration.
    /// </summary>
    public delegate void GetAllWarrantyLengthsCompletedEventHandler(object sender, GetAllWarrantyLengthsCompletedEventArgs e);
    /// <summary>
    /// Error's static type is Exception. To react to a particular failure, a handler tests the
    /// exception's runtime type.
    /// </summary>
    public class GetAllWarrantyLengthsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllWarrantyLengthsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Each += on a list of this type goes through Delegate.Combine and returns a new delegate
    /// instance.
    /// </summary>
    public delegate void GetAllWorkflowGroupsCompletedEventHandler(object sender, GetAllWorkflowGroupsCompletedEventArgs e);
    /// <summary>
    /// The hierarchy runs from this class to AsyncCompletedEventArgs to EventArgs. A handler can
    /// treat an instance as any of the three.
    /// </summary>
    public class GetAllWorkflowGroupsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllWorkflowGroupsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the GetAllWorkflowGroups delegate above. An event declared
    /// with one type rejects instances of the other.
    /// </summary>
    public delegate void GetAllWorkflowsCompletedEventHandler(object sender, GetAllWorkflowsCompletedEventArgs e);
    /// <summary>
    /// Cancelled comes straight from the constructor's flag. Neither this class nor the base
    /// changes it afterwards.
    /// </summary>
    public class GetAllWorkflowsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllWorkflowsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// An anonymous method written as delegate { ... } with no parameter list also converts to this
    /// delegate and ignores both arguments.
    /// </summary>
    public delegate void GetAppointmentCancellationReasonsCompletedEventHandler(object sender, GetAppointmentCancellationReasonsCompletedEventArgs e);
    /// <summary>
    /// The internal constructor takes the same four parameters, in the same order, as every other
    /// args class in this namespace.
    /// </summary>
    public class GetAppointmentCancellationReasonsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAppointmentCancellationReasonsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, like the Delete and Save AttributeSignOffDisclaimer
    /// delegates. One method with an AsyncCompletedEventArgs parameter fits all three.
    /// </summary>
    public delegate void GetAttributeSignOffDisclaimerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// A handler method does not need to be public. Method group conversion only needs the method
    /// to be accessible where the delegate is created.
    /// </summary>
    public delegate void GetAvailableSchedulePercentagesCompletedEventHandler(object sender, GetAvailableSchedulePercentagesCompletedEventArgs e);
    /// <summary>
    /// UserState returns the object passed to the constructor as userState, or null if null was
    /// passed.
    /// </summary>
    public class GetAvailableSchedulePercentagesCompletedEventArgs : AsyncCompletedEventArgs { internal GetAvailableSchedulePercentagesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Method group conversion matches parameter count exactly. A method with an extra optional
    /// third parameter does not convert to this two-parameter delegate.
    /// </summary>
    public delegate void GetBrandVersionFilteringRulesCompletedEventHandler(object sender, GetBrandVersionFilteringRulesCompletedEventArgs e);
    /// <summary>
    /// An instance keeps its exception reference for as long as the instance lives. A handler that
    /// caches it also keeps that exception reachable.
    /// </summary>
    public class GetBrandVersionFilteringRulesCompletedEventArgs : AsyncCompletedEventArgs { internal GetBrandVersionFilteringRulesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from GetUserBusinessSegmentsCompletedEventHandler further down.
    /// The two take unrelated args types.
    /// </summary>
    public delegate void GetBusinessSegmentsCompletedEventHandler(object sender, GetBusinessSegmentsCompletedEventArgs e);
    /// <summary>
    /// Error and Cancelled are the only outcome signals the base class provides. Cancelled true
    /// with Error null means a cancellation without a failure.
    /// </summary>
    public class GetBusinessSegmentsCompletedEventArgs : AsyncCompletedEventArgs { internal GetBusinessSegmentsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes only base args. A handler of the GetCenterpointDBPassword completion
    /// sees just Error, Cancelled and UserState.
    /// </summary>
    public delegate void GetCenterpointDBPasswordCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Passing an args object of the wrong type when invoking this delegate is a compile-time
    /// error, not a runtime one.
    /// </summary>
    public delegate void GetCentralizedProductFilterRuleVersionsCompletedEventHandler(object sender, GetCentralizedProductFilterRuleVersionsCompletedEventArgs e);
    /// <summary>
    /// Because the constructor matches every sibling class, code that builds one of these can be
    /// adapted to another by changing only the type name.
    /// </summary>
    public class GetCentralizedProductFilterRuleVersionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetCentralizedProductFilterRuleVersionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler that throws leaves the invocation list intact. The next invocation calls every
    /// subscriber again from the start.
    /// </summary>
    public delegate void GetClientDisclaimersForUserCompletedEventHandler(object sender, GetClientDisclaimersForUserCompletedEventArgs e);
    /// <summary>
    /// Error returns the exception object as given. Its stack trace is whatever the object held
    /// when it reached the constructor.
    /// </summary>
    public class GetClientDisclaimersForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientDisclaimersForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of the GetClientExternalClientSearchUpdateTimeStamp pair. The 2-suffixed
    /// delegate below uses a separate args type.
    /// </summary>
    public delegate void GetClientExternalClientSearchUpdateTimeStampCompletedEventHandler(object sender, GetClientExternalClientSearchUpdateTimeStampCompletedEventArgs e);
    /// <summary>
    /// This args class belongs to the unsuffixed delegate and cannot replace the 2-suffixed class
    /// below.
    /// </summary>
    public class GetClientExternalClientSearchUpdateTimeStampCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientExternalClientSearchUpdateTimeStampCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Only a handler typed for AsyncCompletedEventArgs or EventArgs can subscribe to both this
    /// delegate and the one above.
    /// </summary>
    public delegate void GetClientExternalClientSearchUpdateTimeStamp2CompletedEventHandler(object sender, GetClientExternalClientSearchUpdateTimeStamp2CompletedEventArgs e);
    /// <summary>
    /// This class shares a base with its unsuffixed sibling, but no conversion exists between the
    /// two.
    /// </summary>
    public class GetClientExternalClientSearchUpdateTimeStamp2CompletedEventArgs : AsyncCompletedEventArgs { internal GetClientExternalClientSearchUpdateTimeStamp2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler receives the sender first and the args second, which is the usual .NET event
    /// shape.
    /// </summary>
    public delegate void GetClientInformationCompletedEventHandler(object sender, GetClientInformationCompletedEventArgs e);
    /// <summary>
    /// Error is read-only. A handler cannot clear it to mark the failure as handled, so any such
    /// mark must be kept outside the args.
    /// </summary>
    public class GetClientInformationCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientInformationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Delegate.Remove with a handler that is not in the list leaves the list unchanged and raises
    /// no error.
    /// </summary>
    public delegate void GetClientInstallersCompletedEventHandler(object sender, GetClientInstallersCompletedEventArgs e);
    /// <summary>
    /// When cancelled is true and an exception is also given, the instance keeps both, and a
    /// handler can see each of them.
    /// </summary>
    public class GetClientInstallersCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientInstallersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, unlike GetClientListForUserCompletedEventHandler just below,
    /// which uses a derived type.
    /// </summary>
    public delegate void GetClientListForContactInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate needs GetClientListForUserCompletedEventArgs. A method written for the
    /// base-args delegate above binds here too, but a method typed for this class does not bind
    /// there.
    /// </summary>
    public delegate void GetClientListForUserCompletedEventHandler(object sender, GetClientListForUserCompletedEventArgs e);
    /// <summary>
    /// Reflection finds the constructor only when non-public constructors are requested, for
    /// example with BindingFlags.NonPublic.
    /// </summary>
    public class GetClientListForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientListForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args. A handler of the GetClientName completion reads the outcome
    /// from the three base properties alone.
    /// </summary>
    public delegate void GetClientNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is separate from GetClientNotesCompletedEventHandler just below, and each
    /// takes its own args class.
    /// </summary>
    public delegate void GetClientNoteTypesCompletedEventHandler(object sender, GetClientNoteTypesCompletedEventArgs e);
    /// <summary>
    /// UserState is typed object and can hold any value the completing code passed as userState.
    /// </summary>
    public class GetClientNoteTypesCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientNoteTypesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method declared for GetClientNoteTypesCompletedEventArgs cannot subscribe to this
    /// delegate.
    /// </summary>
    public delegate void GetClientNotesCompletedEventHandler(object sender, GetClientNotesCompletedEventArgs e);
    /// <summary>
    /// This class shares a base with GetClientNoteTypesCompletedEventArgs. A shared handler can
    /// tell the two apart with a type pattern such as e is GetClientNotesCompletedEventArgs.
    /// </summary>
    public class GetClientNotesCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientNotesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Subscribers are called one after another with the same args instance.
    /// </summary>
    public delegate void GetClientTaxCodesCompletedEventHandler(object sender, GetClientTaxCodesCompletedEventArgs e);
    /// <summary>
    /// This class is distinct from GetTaxCodesForClientVersionedCompletedEventArgs further down;
    /// they are related only through their shared base.
    /// </summary>
    public class GetClientTaxCodesCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientTaxCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate opens a run of five GetClients* delegates that all take the base
    /// AsyncCompletedEventArgs. One handler method fits each of them.
    /// </summary>
    public delegate void GetClientsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The signature matches the delegate above, but this is a separate type. An event declared
    /// with one rejects an instance of the other.
    /// </summary>
    public delegate void GetClientsForScheduledQuoteTasksCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes base args. A GetClientsForUser handler reads Error and Cancelled and
    /// gets no typed payload.
    /// </summary>
    public delegate void GetClientsForUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This 2-suffixed delegate still takes base args, so its handler signature is the same as the
    /// unsuffixed one above.
    /// </summary>
    public delegate void GetClientsForUser2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This is the last of the five base-args GetClients* delegates. Here the Versioned suffix
    /// brings no separate args class, unlike several other Versioned delegates in this namespace.
    /// </summary>
    public delegate void GetClientsForUserVersionedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// After the base-args run, this delegate takes a derived args type again. A base-args handler
    /// still fits through contravariance.
    /// </summary>
    public delegate void GetClientsPayTermsCompletedEventHandler(object sender, GetClientsPayTermsCompletedEventArgs e);
    /// <summary>
    /// This class has no relation to GetPayTermsCompletedEventArgs or
    /// GetDealerCustomerPaymentTermsCompletedEventArgs beyond their shared base.
    /// </summary>
    public class GetClientsPayTermsCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsPayTermsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to GetSalesRepCompletedEventHandler further down; the two take
    /// unrelated args classes.
    /// </summary>
    public delegate void GetClientsSalesRepCompletedEventHandler(object sender, GetClientsSalesRepCompletedEventArgs e);
    /// <summary>
    /// Reading Error first tells a handler whether the GetClientsSalesRep completion ended
    /// normally.
    /// </summary>
    public class GetClientsSalesRepCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsSalesRepCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler attached here receives GetClientsToLicensesCompletedEventArgs and can pass it on
    /// to any method that expects EventArgs.
    /// </summary>
    public delegate void GetClientsToLicensesCompletedEventHandler(object sender, GetClientsToLicensesCompletedEventArgs e);
    /// <summary>
    /// The constructor is internal, so a handler here never receives an instance built by an
    /// assembly that lacks friend access.
    /// </summary>
    public class GetClientsToLicensesCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsToLicensesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the AssociationSetting delegate below, even though the names
    /// share a stem.
    /// </summary>
    public delegate void GetClientsToReportsCompletedEventHandler(object sender, GetClientsToReportsCompletedEventArgs e);
    /// <summary>
    /// A handler for the AssociationSetting delegate cannot accept this class, because the two args
    /// classes are siblings.
    /// </summary>
    public class GetClientsToReportsCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsToReportsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is a separate delegate type with no inheritance link to
    /// GetClientsToReportsCompletedEventHandler; delegate types cannot derive from one another.
    /// </summary>
    public delegate void GetClientsToReportsAssociationSettingCompletedEventHandler(object sender, GetClientsToReportsAssociationSettingCompletedEventArgs e);
    /// <summary>
    /// This class uses the four-parameter internal constructor shared by every args class here and
    /// stores nothing beyond the base.
    /// </summary>
    public class GetClientsToReportsAssociationSettingCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsToReportsAssociationSettingCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// You can bind an async void method here, but invoking the delegate does not wait for the
    /// method's awaited work to finish.
    /// </summary>
    public delegate void GetContactsForResourceGroupCompletedEventHandler(object sender, GetContactsForResourceGroupCompletedEventArgs e);
    /// <summary>
    /// Once the internal constructor has run, the instance carries only the base outcome and cannot
    /// be changed.
    /// </summary>
    public class GetContactsForResourceGroupCompletedEventArgs : AsyncCompletedEventArgs { internal GetContactsForResourceGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of two GetCountTasks* delegates, and each has its own args class.
    /// </summary>
    public delegate void GetCountTasksWithTaskIDCompletedEventHandler(object sender, GetCountTasksWithTaskIDCompletedEventArgs e);
    /// <summary>
    /// The outcome comes from the constructor, and nothing in the class or its base can change it
    /// later.
    /// </summary>
    public class GetCountTasksWithTaskIDCompletedEventArgs : AsyncCompletedEventArgs { internal GetCountTasksWithTaskIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler for this second GetCountTasks* delegate must take
    /// GetCountTasksWithWorkflowGroupCompletedEventArgs or a base type.
    /// </summary>
    public delegate void GetCountTasksWithWorkflowGroupCompletedEventHandler(object sender, GetCountTasksWithWorkflowGroupCompletedEventArgs e);
    /// <summary>
    /// For an instance of this class, the type test e is GetCountTasksWithTaskIDCompletedEventArgs
    /// evaluates to false.
    /// </summary>
    public class GetCountTasksWithWorkflowGroupCompletedEventArgs : AsyncCompletedEventArgs { internal GetCountTasksWithWorkflowGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Its Versioned counterpart below takes a different args class, so one derived-typed handler
    /// cannot serve both.
    /// </summary>
    public delegate void GetCustomLineTypesCompletedEventHandler(object sender, GetCustomLineTypesCompletedEventArgs e);
    public class GetCustomLineTypesCompletedEventArgs : AsyncCompletedEventArgs { internal GetCustomLineTypesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for GetCustomLineTypesCompletedEventArgs does not bind to this Versioned
    /// delegate.
    /// </summary>
    public delegate void GetCustomLineTypesVersionedCompletedEventHandler(object sender, GetCustomLineTypesVersionedCompletedEventArgs e);
    /// <summary>
    /// This class is a sibling of GetCustomLineTypesCompletedEventArgs, not a subclass of it.
    /// </summary>
    public class GetCustomLineTypesVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetCustomLineTypesVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the GetCustomProcessTasksForUser delegate below.
    /// </summary>
    public delegate void GetCustomProcessQuoteTasksForUserCompletedEventHandler(object sender, GetCustomProcessQuoteTasksForUserCompletedEventArgs e);
    /// <summary>
    /// For the base properties, Error null with Cancelled false is the success case.
    /// </summary>
    public class GetCustomProcessQuoteTasksForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetCustomProcessQuoteTasksForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for either derived CustomProcess args class cannot be shared between the two
    /// CustomProcess delegates.
    /// </summary>
    public delegate void GetCustomProcessTasksForUserCompletedEventHandler(object sender, GetCustomProcessTasksForUserCompletedEventArgs e);
    public class GetCustomProcessTasksForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetCustomProcessTasksForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler can unsubscribe itself while the delegate is being invoked. That affects later
    /// invocations but not the current one, which works on the list captured when it started.
    /// </summary>
    public delegate void GetCustomSetupChargesCompletedEventHandler(object sender, GetCustomSetupChargesCompletedEventArgs e);
    /// <summary>
    /// This class has no relation to the InstallationCharges args classes beyond their shared base.
    /// </summary>
    public class GetCustomSetupChargesCompletedEventArgs : AsyncCompletedEventArgs { internal GetCustomSetupChargesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler added during an invocation likewise takes effect from the next invocation.
    /// </summary>
    public delegate void GetDataForLocalSyncCompletedEventHandler(object sender, GetDataForLocalSyncCompletedEventArgs e);
    /// <summary>
    /// Cancelled and Error come from the constructor and are the only outcome information this type
    /// carries.
    /// </summary>
    public class GetDataForLocalSyncCompletedEventArgs : AsyncCompletedEventArgs { internal GetDataForLocalSyncCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetDataSetFromLicensedProcedureCompletedEventHandler(object sender, GetDataSetFromLicensedProcedureCompletedEventArgs e);
    /// <summary>
    /// Apart from sender, the runtime type of this class is what tells a shared handler which
    /// completion it is handling.
    /// </summary>
    public class GetDataSetFromLicensedProcedureCompletedEventArgs : AsyncCompletedEventArgs { internal GetDataSetFromLicensedProcedureCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The List variant below has its own delegate and its own args class.
    /// </summary>
    public delegate void GetDealerCustomerPaymentTermsCompletedEventHandler(object sender, GetDealerCustomerPaymentTermsCompletedEventArgs e);
    /// <summary>
    /// This class cannot be converted to the List args class; the two only share a base.
    /// </summary>
    public class GetDealerCustomerPaymentTermsCompletedEventArgs : AsyncCompletedEventArgs { internal GetDealerCustomerPaymentTermsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler for this List variant needs GetDealerCustomerPaymentTermsListCompletedEventArgs
    /// or a base type as its second parameter.
    /// </summary>
    public delegate void GetDealerCustomerPaymentTermsListCompletedEventHandler(object sender, GetDealerCustomerPaymentTermsListCompletedEventArgs e);
    public class GetDealerCustomerPaymentTermsListCompletedEventArgs : AsyncCompletedEventArgs { internal GetDealerCustomerPaymentTermsListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to GetPKVendorsCompletedEventHandler below.
    /// </summary>
    public delegate void GetDealerVendorsCompletedEventHandler(object sender, GetDealerVendorsCompletedEventArgs e);
    /// <summary>
    /// UserState is whatever object the constructor received; no type check is made on it.
    /// </summary>
    public class GetDealerVendorsCompletedEventArgs : AsyncCompletedEventArgs { internal GetDealerVendorsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes a derived args type, while the three GetDiscounts* delegates after it
    /// take the base type.
    /// </summary>
    public delegate void GetDiscountCodesCompletedEventHandler(object sender, GetDiscountCodesCompletedEventArgs e);
    /// <summary>
    /// A handler written for any of the three base-args GetDiscounts* delegates below can also bind
    /// to the GetDiscountCodes delegate, because its parameter type is a base of this class.
    /// </summary>
    public class GetDiscountCodesCompletedEventArgs : AsyncCompletedEventArgs { internal GetDiscountCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so its handler sees Error, Cancelled and UserState only.
    /// </summary>
    public delegate void GetDiscountsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The signature matches the delegate above, but this is a different delegate type.
    /// </summary>
    public delegate void GetDiscounts2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate has no derived args class, unlike GetUserDiscountsVersioned further down.
    /// </summary>
    public delegate void GetDiscountsVersionedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// A local function with matching parameters converts to this delegate like any other method.
    /// </summary>
    public delegate void GetExcludeDaysCompletedEventHandler(object sender, GetExcludeDaysCompletedEventArgs e);
    /// <summary>
    /// Error holds an exception object, not a message. A handler that wants text reads
    /// Error.Message.
    /// </summary>
    public class GetExcludeDaysCompletedEventArgs : AsyncCompletedEventArgs { internal GetExcludeDaysCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The bound method's return type must be void to match this delegate.
    /// </summary>
    public delegate void GetFaxDataTypeCompletedEventHandler(object sender, GetFaxDataTypeCompletedEventArgs e);
    public class GetFaxDataTypeCompletedEventArgs : AsyncCompletedEventArgs { internal GetFaxDataTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method that returns a value cannot be bound directly. A lambda whose body calls a
    /// value-returning method can be, and the value is discarded.
    /// </summary>
    public delegate void GetGlobalSettingsCompletedEventHandler(object sender, GetGlobalSettingsCompletedEventArgs e);
    /// <summary>
    /// This class is distinct from GetSecuritySettingsCompletedEventArgs and from the
    /// PreferencesGlobalChanges args classes.
    /// </summary>
    public class GetGlobalSettingsCompletedEventArgs : AsyncCompletedEventArgs { internal GetGlobalSettingsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from FillHistoricalServiceTableCompletedEventHandler near the top.
    /// </summary>
    public delegate void GetHistoricalServiceTableCompletedEventHandler(object sender, GetHistoricalServiceTableCompletedEventArgs e);
    /// <summary>
    /// There is no conversion between this class and FillHistoricalServiceTableCompletedEventArgs.
    /// </summary>
    public class GetHistoricalServiceTableCompletedEventArgs : AsyncCompletedEventArgs { internal GetHistoricalServiceTableCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of four InstallationCategories and InstallationChargesAll delegates, each
    /// with its own args class.
    /// </summary>
    public delegate void GetInstallationCategoriesCompletedEventHandler(object sender, GetInstallationCategoriesCompletedEventArgs e);
    /// <summary>
    /// This class is a sibling of the Versioned args class below, not a base of it.
    /// </summary>
    public class GetInstallationCategoriesCompletedEventArgs : AsyncCompletedEventArgs { internal GetInstallationCategoriesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the unversioned GetInstallationCategories args does not fit this
    /// delegate.
    /// </summary>
    public delegate void GetInstallationCategoriesVersionedCompletedEventHandler(object sender, GetInstallationCategoriesVersionedCompletedEventArgs e);
    /// <summary>
    /// A handler that checks Cancelled first avoids treating a cancelled completion as a failure
    /// when Error is null.
    /// </summary>
    public class GetInstallationCategoriesVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetInstallationCategoriesVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the Delete and Save InstallationCharges delegates.
    /// </summary>
    public delegate void GetInstallationChargesAllCompletedEventHandler(object sender, GetInstallationChargesAllCompletedEventArgs e);
    /// <summary>
    /// All subscribers of a single invocation share one instance of this class.
    /// </summary>
    public class GetInstallationChargesAllCompletedEventArgs : AsyncCompletedEventArgs { internal GetInstallationChargesAllCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler for this Versioned counterpart must accept
    /// GetInstallationChargesAllVersionedCompletedEventArgs or a base type.
    /// </summary>
    public delegate void GetInstallationChargesAllVersionedCompletedEventHandler(object sender, GetInstallationChargesAllVersionedCompletedEventArgs e);
    /// <summary>
    /// This class has no inheritance link to the unversioned GetInstallationChargesAll args class
    /// above.
    /// </summary>
    public class GetInstallationChargesAllVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetInstallationChargesAllVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the GetAllMessageOfTheDay and
    /// GetMessageOfTheDayToApplications delegates.
    /// </summary>
    public delegate void GetLastMsgOfTheDayUpdatedCompletedEventHandler(object sender, GetLastMsgOfTheDayUpdatedCompletedEventArgs e);
    public class GetLastMsgOfTheDayUpdatedCompletedEventArgs : AsyncCompletedEventArgs { internal GetLastMsgOfTheDayUpdatedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// What happens when a handler throws is decided by the code that invokes this delegate, not by
    /// the delegate.
    /// </summary>
    public delegate void GetLeadTimeCodesCompletedEventHandler(object sender, GetLeadTimeCodesCompletedEventArgs e);
    /// <summary>
    /// An instance needs no disposing or closing.
    /// </summary>
    public class GetLeadTimeCodesCompletedEventArgs : AsyncCompletedEventArgs { internal GetLeadTimeCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of four License* delegates, and each has its own args type.
    /// </summary>
    public delegate void GetLicenseIDForClientCompletedEventHandler(object sender, GetLicenseIDForClientCompletedEventArgs e);
    /// <summary>
    /// A shared handler tells this class apart from the other three License* args classes by its
    /// runtime type.
    /// </summary>
    public class GetLicenseIDForClientCompletedEventArgs : AsyncCompletedEventArgs { internal GetLicenseIDForClientCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate cannot replace the GetLicenseIDForClient delegate, despite the similar names.
    /// </summary>
    public delegate void GetLicenseIDsForUserCompletedEventHandler(object sender, GetLicenseIDsForUserCompletedEventArgs e);
    public class GetLicenseIDsForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetLicenseIDsForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// While no handler is attached, a field of this delegate type holds null.
    /// </summary>
    public delegate void GetLicensedApplicationsCompletedEventHandler(object sender, GetLicensedApplicationsCompletedEventArgs e);
    /// <summary>
    /// Cancelled is false unless the completing code passed true.
    /// </summary>
    public class GetLicensedApplicationsCompletedEventArgs : AsyncCompletedEventArgs { internal GetLicensedApplicationsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate ends the License* group; a base-args handler can serve all four.
    /// </summary>
    public delegate void GetLicensesCompletedEventHandler(object sender, GetLicensesCompletedEventArgs e);
    public class GetLicensesCompletedEventArgs : AsyncCompletedEventArgs { internal GetLicensesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of five LineItem* delegates. The two Versioned ones also take their own
    /// args classes.
    /// </summary>
    public delegate void GetLineItemInfoCompletedEventHandler(object sender, GetLineItemInfoCompletedEventArgs e);
    public class GetLineItemInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetLineItemInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for GetLineItemInfoCompletedEventArgs does not bind to this Versioned
    /// delegate.
    /// </summary>
    public delegate void GetLineItemInfoVersionedCompletedEventHandler(object sender, GetLineItemInfoVersionedCompletedEventArgs e);
    /// <summary>
    /// This class is a sibling of GetLineItemInfoCompletedEventArgs, not a subclass of it.
    /// </summary>
    public class GetLineItemInfoVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetLineItemInfoVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate's args class is separate from both the GetInstallationChargesAll args and the
    /// Versioned args two lines below.
    /// </summary>
    public delegate void GetLineItemInstallationChargesForQuoteCompletedEventHandler(object sender, GetLineItemInstallationChargesForQuoteCompletedEventArgs e);
    public class GetLineItemInstallationChargesForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal GetLineItemInstallationChargesForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This Versioned delegate needs its own args class or a base type in its handler.
    /// </summary>
    public delegate void GetLineItemInstallationChargesForQuoteVersionedCompletedEventHandler(object sender, GetLineItemInstallationChargesForQuoteVersionedCompletedEventArgs e);
    public class GetLineItemInstallationChargesForQuoteVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetLineItemInstallationChargesForQuoteVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to SumOfLineItemsCompletedEventHandler, which takes base args.
    /// </summary>
    public delegate void GetLineItemsForQuoteCompletedEventHandler(object sender, GetLineItemsForQuoteCompletedEventArgs e);
    public class GetLineItemsForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal GetLineItemsForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args and has the same signature as
    /// GetAllLocalizationsCompletedEventHandler, so one method can handle both.
    /// </summary>
    public delegate void GetLocalizationsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate uses a derived args class, while its 2-suffixed sibling just below takes base
    /// args.
    /// </summary>
    public delegate void GetLoginSynchronizationCategoriesCompletedEventHandler(object sender, GetLoginSynchronizationCategoriesCompletedEventArgs e);
    /// <summary>
    /// A handler of the 2 variant receives only the base properties, never an instance typed as
    /// this class.
    /// </summary>
    public class GetLoginSynchronizationCategoriesCompletedEventArgs : AsyncCompletedEventArgs { internal GetLoginSynchronizationCategoriesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This 2 variant takes base args. A method written for it also binds to the derived-typed
    /// delegate above.
    /// </summary>
    public delegate void GetLoginSynchronizationCategories2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes base args, so a GetMachineName handler reads only Error, Cancelled and
    /// UserState.
    /// </summary>
    public delegate void GetMachineNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is distinct from the other two MessageOfTheDay-stem delegates in this
    /// namespace.
    /// </summary>
    public delegate void GetMessageOfTheDayToApplicationsCompletedEventHandler(object sender, GetMessageOfTheDayToApplicationsCompletedEventArgs e);
    /// <summary>
    /// This class has no inheritance link to GetAllMessageOfTheDayCompletedEventArgs.
    /// </summary>
    public class GetMessageOfTheDayToApplicationsCompletedEventArgs : AsyncCompletedEventArgs { internal GetMessageOfTheDayToApplicationsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so a GetMiscData handler gets no typed payload.
    /// </summary>
    public delegate void GetMiscDataCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is separate from the GetNotificationsForUser delegate below, and each takes
    /// its own args class.
    /// </summary>
    public delegate void GetNotificationsCountForUserCompletedEventHandler(object sender, GetNotificationsCountForUserCompletedEventArgs e);
    /// <summary>
    /// A non-null Error marks the GetNotificationsCountForUser completion as failed.
    /// </summary>
    public class GetNotificationsCountForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetNotificationsCountForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetNotificationsCountForUserCompletedEventArgs cannot subscribe to this
    /// delegate.
    /// </summary>
    public delegate void GetNotificationsForUserCompletedEventHandler(object sender, GetNotificationsForUserCompletedEventArgs e);
    public class GetNotificationsForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetNotificationsForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Only methods with an (object, GetOrderTypesCompletedEventArgs) signature, or a signature
    /// with base args, bind to this delegate.
    /// </summary>
    public delegate void GetOrderTypesCompletedEventHandler(object sender, GetOrderTypesCompletedEventArgs e);
    public class GetOrderTypesCompletedEventArgs : AsyncCompletedEventArgs { internal GetOrderTypesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is unrelated to GetDealerVendorsCompletedEventHandler above.
    /// </summary>
    public delegate void GetPKVendorsCompletedEventHandler(object sender, GetPKVendorsCompletedEventArgs e);
    public class GetPKVendorsCompletedEventArgs : AsyncCompletedEventArgs { internal GetPKVendorsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetClientsPayTermsCompletedEventHandler and the
    /// DealerCustomerPaymentTerms delegates.
    /// </summary>
    public delegate void GetPayTermsCompletedEventHandler(object sender, GetPayTermsCompletedEventArgs e);
    public class GetPayTermsCompletedEventArgs : AsyncCompletedEventArgs { internal GetPayTermsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of three PreferencesGlobalChanges delegates, and each takes its own args
    /// class.
    /// </summary>
    public delegate void GetPreferencesGlobalChangesCompletedEventHandler(object sender, GetPreferencesGlobalChangesCompletedEventArgs e);
    /// <summary>
    /// This class cannot be converted to the 2 or Translations args classes that follow.
    /// </summary>
    public class GetPreferencesGlobalChangesCompletedEventArgs : AsyncCompletedEventArgs { internal GetPreferencesGlobalChangesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler written for the unsuffixed PreferencesGlobalChanges args does not bind to this 2
    /// variant.
    /// </summary>
    public delegate void GetPreferencesGlobalChanges2CompletedEventHandler(object sender, GetPreferencesGlobalChanges2CompletedEventArgs e);
    public class GetPreferencesGlobalChanges2CompletedEventArgs : AsyncCompletedEventArgs { internal GetPreferencesGlobalChanges2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This Translations delegate has no relation to
    /// GetTranslatedPrefsGlobalChangesCompletedEventHandler further down.
    /// </summary>
    public delegate void GetPreferencesGlobalChangesTranslationsCompletedEventHandler(object sender, GetPreferencesGlobalChangesTranslationsCompletedEventArgs e);
    public class GetPreferencesGlobalChangesTranslationsCompletedEventArgs : AsyncCompletedEventArgs { internal GetPreferencesGlobalChangesTranslationsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Unsubscribing a handler that was never added leaves this delegate's list as it was.
    /// </summary>
    public delegate void GetPriceBooksCompletedEventHandler(object sender, GetPriceBooksCompletedEventArgs e);
    public class GetPriceBooksCompletedEventArgs : AsyncCompletedEventArgs { internal GetPriceBooksCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of two ProductTree delegates, with separate args classes.
    /// </summary>
    public delegate void GetProductTreeNodeOverlayImagesCompletedEventHandler(object sender, GetProductTreeNodeOverlayImagesCompletedEventArgs e);
    public class GetProductTreeNodeOverlayImagesCompletedEventArgs : AsyncCompletedEventArgs { internal GetProductTreeNodeOverlayImagesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the NodeOverlayImages args does not fit this delegate.
    /// </summary>
    public delegate void GetProductTreeOverlayImageToFilePathsCompletedEventHandler(object sender, GetProductTreeOverlayImageToFilePathsCompletedEventArgs e);
    public class GetProductTreeOverlayImageToFilePathsCompletedEventArgs : AsyncCompletedEventArgs { internal GetProductTreeOverlayImageToFilePathsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes a derived args class, while GetPromotionDiscounts2 just below takes base
    /// args.
    /// </summary>
    public delegate void GetPromotionDiscountsCompletedEventHandler(object sender, GetPromotionDiscountsCompletedEventArgs e);
    /// <summary>
    /// A base-args handler written for the 2 variant can also bind to the unsuffixed delegate
    /// above, but a method typed for this class cannot bind to the 2 variant.
    /// </summary>
    public class GetPromotionDiscountsCompletedEventArgs : AsyncCompletedEventArgs { internal GetPromotionDiscountsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This 2 variant takes base args, so its handler sees only Error, Cancelled and UserState.
    /// </summary>
    public delegate void GetPromotionDiscounts2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// GetPromotions and GetPromotions2 both take derived args, each its own class.
    /// </summary>
    public delegate void GetPromotionsCompletedEventHandler(object sender, GetPromotionsCompletedEventArgs e);
    /// <summary>
    /// This class is a sibling of GetPromotions2CompletedEventArgs, not a base of it.
    /// </summary>
    public class GetPromotionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetPromotionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetPromotionsCompletedEventArgs cannot subscribe to this 2 delegate.
    /// </summary>
    public delegate void GetPromotions2CompletedEventHandler(object sender, GetPromotions2CompletedEventArgs e);
    public class GetPromotions2CompletedEventArgs : AsyncCompletedEventArgs { internal GetPromotions2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The two DiscountOverridesForClients delegates both take base args, so one method fits both.
    /// </summary>
    public delegate void GetPromotionsDiscountOverridesForClientsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This 2 variant has the same signature as the delegate above, yet it is a separate type.
    /// </summary>
    public delegate void GetPromotionsDiscountOverridesForClients2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Unlike the two DiscountOverrides delegates above, this one takes a derived args class.
    /// </summary>
    public delegate void GetPromotionsForClientsCompletedEventHandler(object sender, GetPromotionsForClientsCompletedEventArgs e);
    public class GetPromotionsForClientsCompletedEventArgs : AsyncCompletedEventArgs { internal GetPromotionsForClientsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This 2 variant has its own args class, so a handler typed for the unsuffixed one does not
    /// bind here.
    /// </summary>
    public delegate void GetPromotionsForClients2CompletedEventHandler(object sender, GetPromotionsForClients2CompletedEventArgs e);
    public class GetPromotionsForClients2CompletedEventArgs : AsyncCompletedEventArgs { internal GetPromotionsForClients2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler for this QBMS delegate receives
    /// GetQBMSConnectionTicketForClientCompletedEventArgs, which adds nothing to the base.
    /// </summary>
    public delegate void GetQBMSConnectionTicketForClientCompletedEventHandler(object sender, GetQBMSConnectionTicketForClientCompletedEventArgs e);
    public class GetQBMSConnectionTicketForClientCompletedEventArgs : AsyncCompletedEventArgs { internal GetQBMSConnectionTicketForClientCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the QuotePrintHeaders delegate below.
    /// </summary>
    public delegate void GetQuoteHeaderExpandableFieldsCompletedEventHandler(object sender, GetQuoteHeaderExpandableFieldsCompletedEventArgs e);
    public class GetQuoteHeaderExpandableFieldsCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteHeaderExpandableFieldsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to the GetUserQuotePrintHeaderLastUpdate delegate further
    /// down.
    /// </summary>
    public delegate void GetQuotePrintHeadersCompletedEventHandler(object sender, GetQuotePrintHeadersCompletedEventArgs e);
    public class GetQuotePrintHeadersCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuotePrintHeadersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so a GetQuoteTaskSearchResults handler reads only the three
    /// base properties.
    /// </summary>
    public delegate void GetQuoteTaskSearchResultsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is distinct from GetCustomProcessQuoteTasksForUserCompletedEventHandler, and
    /// their args classes are unrelated.
    /// </summary>
    public delegate void GetQuoteTasksForUserCompletedEventHandler(object sender, GetQuoteTasksForUserCompletedEventArgs e);
    public class GetQuoteTasksForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteTasksForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler may attach itself more than once, and each attachment runs once per invocation.
    /// </summary>
    public delegate void GetQuoteTemplatesCompletedEventHandler(object sender, GetQuoteTemplatesCompletedEventArgs e);
    public class GetQuoteTemplatesCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteTemplatesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of two QuoteWFInfo-stem delegates here; the ForUser one below takes a
    /// separate args class.
    /// </summary>
    public delegate void GetQuoteWFInfoCompletedEventHandler(object sender, GetQuoteWFInfoCompletedEventArgs e);
    /// <summary>
    /// This class is not related to GetAllQuoteWFInfosCompletedEventArgs beyond their shared base.
    /// </summary>
    public class GetQuoteWFInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteWFInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for GetQuoteWFInfoCompletedEventArgs cannot subscribe to this delegate.
    /// </summary>
    public delegate void GetQuoteWFInfosForUserCompletedEventHandler(object sender, GetQuoteWFInfosForUserCompletedEventArgs e);
    public class GetQuoteWFInfosForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteWFInfosForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetAppointmentCancellationReasonsCompletedEventHandler.
    /// </summary>
    public delegate void GetReasonCodesCompletedEventHandler(object sender, GetReasonCodesCompletedEventArgs e);
    public class GetReasonCodesCompletedEventArgs : AsyncCompletedEventArgs { internal GetReasonCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Only an exact args type or a base type is accepted as the handler's second parameter.
    /// </summary>
    public delegate void GetResponsibilityCodesCompletedEventHandler(object sender, GetResponsibilityCodesCompletedEventArgs e);
    public class GetResponsibilityCodesCompletedEventArgs : AsyncCompletedEventArgs { internal GetResponsibilityCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is unrelated to the GetClientsSalesRep delegate above.
    /// </summary>
    public delegate void GetSalesRepCompletedEventHandler(object sender, GetSalesRepCompletedEventArgs e);
    public class GetSalesRepCompletedEventArgs : AsyncCompletedEventArgs { internal GetSalesRepCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so the handler sees no typed payload.
    /// </summary>
    public delegate void GetSalesTerritoriesForUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is separate from UpdateSchedulableHeldItemsForQuoteCompletedEventHandler
    /// further down.
    /// </summary>
    public delegate void GetSchedulableHeldItemsForQuoteCompletedEventHandler(object sender, GetSchedulableHeldItemsForQuoteCompletedEventArgs e);
    public class GetSchedulableHeldItemsForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal GetSchedulableHeldItemsForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A shared handler can tell this completion apart from the other Schedul*-stem ones by the
    /// runtime type of its args.
    /// </summary>
    public delegate void GetSchedulableUsersCompletedEventHandler(object sender, GetSchedulableUsersCompletedEventArgs e);
    public class GetSchedulableUsersCompletedEventArgs : AsyncCompletedEventArgs { internal GetSchedulableUsersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives GetScheduleInfoForGroupByDateCompletedEventArgs, which adds no members.
    /// </summary>
    public delegate void GetScheduleInfoForGroupByDateCompletedEventHandler(object sender, GetScheduleInfoForGroupByDateCompletedEventArgs e);
    public class GetScheduleInfoForGroupByDateCompletedEventArgs : AsyncCompletedEventArgs { internal GetScheduleInfoForGroupByDateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, unlike the Schedul*-stem delegates around it.
    /// </summary>
    public delegate void GetScheduledTaskQuoteDetailsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate and its 2 variant below each take their own args class.
    /// </summary>
    public delegate void GetSecuritySettingsCompletedEventHandler(object sender, GetSecuritySettingsCompletedEventArgs e);
    public class GetSecuritySettingsCompletedEventArgs : AsyncCompletedEventArgs { internal GetSecuritySettingsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for GetSecuritySettingsCompletedEventArgs does not bind to this 2 delegate.
    /// </summary>
    public delegate void GetSecuritySettings2CompletedEventHandler(object sender, GetSecuritySettings2CompletedEventArgs e);
    public class GetSecuritySettings2CompletedEventArgs : AsyncCompletedEventArgs { internal GetSecuritySettings2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives the base outcome only, through GetServerCultureCompletedEventArgs.
    /// </summary>
    public delegate void GetServerCultureCompletedEventHandler(object sender, GetServerCultureCompletedEventArgs e);
    public class GetServerCultureCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerCultureCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the other TimeStamp-stem delegates, and none of their args
    /// classes convert to one another.
    /// </summary>
    public delegate void GetServerTimeStampCompletedEventHandler(object sender, GetServerTimeStampCompletedEventArgs e);
    public class GetServerTimeStampCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerTimeStampCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of two ServiceInfo delegates, each with its own args class.
    /// </summary>
    public delegate void GetServiceInfoForAppointmentCompletedEventHandler(object sender, GetServiceInfoForAppointmentCompletedEventArgs e);
    public class GetServiceInfoForAppointmentCompletedEventArgs : AsyncCompletedEventArgs { internal GetServiceInfoForAppointmentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the Appointment args cannot subscribe to this Quote delegate.
    /// </summary>
    public delegate void GetServiceInfoForQuoteCompletedEventHandler(object sender, GetServiceInfoForQuoteCompletedEventArgs e);
    public class GetServiceInfoForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal GetServiceInfoForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes a derived args class, unlike the base-args GetQuoteTaskSearchResults
    /// delegate.
    /// </summary>
    public delegate void GetServiceQuoteSearchResultsCompletedEventHandler(object sender, GetServiceQuoteSearchResultsCompletedEventArgs e);
    public class GetServiceQuoteSearchResultsCompletedEventArgs : AsyncCompletedEventArgs { internal GetServiceQuoteSearchResultsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the ShippingMethods and ShippingZones delegates below.
    /// </summary>
    public delegate void GetShippingBranchesCompletedEventHandler(object sender, GetShippingBranchesCompletedEventArgs e);
    public class GetShippingBranchesCompletedEventArgs : AsyncCompletedEventArgs { internal GetShippingBranchesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, while GetShippingMethods just below takes a derived class.
    /// </summary>
    public delegate void GetShippingMethodNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// A method written for the base-args ShippingMethodName delegate also binds here through
    /// contravariance.
    /// </summary>
    public delegate void GetShippingMethodsCompletedEventHandler(object sender, GetShippingMethodsCompletedEventArgs e);
    public class GetShippingMethodsCompletedEventArgs : AsyncCompletedEventArgs { internal GetShippingMethodsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, the same as GetShippingMethodName.
    /// </summary>
    public delegate void GetShippingZoneNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes a derived args class, while the ShippingZoneName delegate above takes
    /// the base type.
    /// </summary>
    public delegate void GetShippingZonesCompletedEventHandler(object sender, GetShippingZonesCompletedEventArgs e);
    public class GetShippingZonesCompletedEventArgs : AsyncCompletedEventArgs { internal GetShippingZonesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so the GetSystemMarginSettings handler reads only the three
    /// base properties.
    /// </summary>
    public delegate void GetSystemMarginSettingsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is distinct from GetDataForLocalSyncCompletedEventHandler, and their args are
    /// unrelated.
    /// </summary>
    public delegate void GetTableSynchronizationDataCompletedEventHandler(object sender, GetTableSynchronizationDataCompletedEventArgs e);
    public class GetTableSynchronizationDataCompletedEventArgs : AsyncCompletedEventArgs { internal GetTableSynchronizationDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This opens a run of TaxCode* delegates in which every one has its own args class. Only a
    /// base-args handler can serve more than one of them.
    /// </summary>
    public delegate void GetTaxCodeForBillingCompletedEventHandler(object sender, GetTaxCodeForBillingCompletedEventArgs e);
    /// <summary>
    /// This class is a sibling of the ByDate, List and Versioned TaxCodeForBilling args classes
    /// that follow.
    /// </summary>
    public class GetTaxCodeForBillingCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeForBillingCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the plain GetTaxCodeForBilling args does not fit this ByDate delegate.
    /// </summary>
    public delegate void GetTaxCodeForBillingByDateCompletedEventHandler(object sender, GetTaxCodeForBillingByDateCompletedEventArgs e);
    public class GetTaxCodeForBillingByDateCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeForBillingByDateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This List delegate has its own args class, separate from the ByDate one above.
    /// </summary>
    public delegate void GetTaxCodeForBillingListCompletedEventHandler(object sender, GetTaxCodeForBillingListCompletedEventArgs e);
    public class GetTaxCodeForBillingListCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeForBillingListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from both the List and the ByDate delegates before it.
    /// </summary>
    public delegate void GetTaxCodeForBillingListByDateCompletedEventHandler(object sender, GetTaxCodeForBillingListByDateCompletedEventArgs e);
    public class GetTaxCodeForBillingListByDateCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeForBillingListByDateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The Versioned delegate for TaxCodeForBilling needs its own args class or a base type.
    /// </summary>
    public delegate void GetTaxCodeForBillingVersionedCompletedEventHandler(object sender, GetTaxCodeForBillingVersionedCompletedEventArgs e);
    public class GetTaxCodeForBillingVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeForBillingVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of three TaxCodeGroups delegates, each with its own args.
    /// </summary>
    public delegate void GetTaxCodeGroupsCompletedEventHandler(object sender, GetTaxCodeGroupsCompletedEventArgs e);
    public class GetTaxCodeGroupsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeGroupsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetTaxCodeGroupsCompletedEventArgs cannot subscribe to this ByDate
    /// delegate.
    /// </summary>
    public delegate void GetTaxCodeGroupsByDateCompletedEventHandler(object sender, GetTaxCodeGroupsByDateCompletedEventArgs e);
    public class GetTaxCodeGroupsByDateCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeGroupsByDateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The ByDateObj delegate has its own args class, separate from the ByDate one above.
    /// </summary>
    public delegate void GetTaxCodeGroupsByDateObjCompletedEventHandler(object sender, GetTaxCodeGroupsByDateObjCompletedEventArgs e);
    public class GetTaxCodeGroupsByDateObjCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeGroupsByDateObjCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of three TaxCodeSchedule delegates, and it mirrors the TaxCodeGroups
    /// pattern.
    /// </summary>
    public delegate void GetTaxCodeScheduleCompletedEventHandler(object sender, GetTaxCodeScheduleCompletedEventArgs e);
    public class GetTaxCodeScheduleCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeScheduleCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the plain TaxCodeSchedule args does not fit this delegate.
    /// </summary>
    public delegate void GetTaxCodeScheduleByDateCompletedEventHandler(object sender, GetTaxCodeScheduleByDateCompletedEventArgs e);
    public class GetTaxCodeScheduleByDateCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeScheduleByDateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The ByDateObj variant's args class has no inheritance link to
    /// GetTaxCodeScheduleByDateCompletedEventArgs.
    /// </summary>
    public delegate void GetTaxCodeScheduleByDateObjCompletedEventHandler(object sender, GetTaxCodeScheduleByDateObjCompletedEventArgs e);
    public class GetTaxCodeScheduleByDateObjCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodeScheduleByDateObjCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetClientTaxCodesCompletedEventHandler above.
    /// </summary>
    public delegate void GetTaxCodesForClientVersionedCompletedEventHandler(object sender, GetTaxCodesForClientVersionedCompletedEventArgs e);
    public class GetTaxCodesForClientVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetTaxCodesForClientVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from GetQuoteTemplatesCompletedEventHandler and
    /// HasTemplatesCompletedEventHandler.
    /// </summary>
    public delegate void GetTemplateInfoCompletedEventHandler(object sender, GetTemplateInfoCompletedEventArgs e);
    public class GetTemplateInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetTemplateInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of two TouchQuote delegates, each with its own args class.
    /// </summary>
    public delegate void GetTouchQuotePresentationsCompletedEventHandler(object sender, GetTouchQuotePresentationsCompletedEventArgs e);
    public class GetTouchQuotePresentationsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchQuotePresentationsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the Presentations args does not bind to this delegate.
    /// </summary>
    public delegate void GetTouchQuoteUIConfigurationCompletedEventHandler(object sender, GetTouchQuoteUIConfigurationCompletedEventArgs e);
    public class GetTouchQuoteUIConfigurationCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchQuoteUIConfigurationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This opens a run of six GetTouchTime* delegates, each with its own args class.
    /// </summary>
    public delegate void GetTouchTimeCompletedEventHandler(object sender, GetTouchTimeCompletedEventArgs e);
    public class GetTouchTimeCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetTouchTimeDataSetCompletedEventHandler just below.
    /// </summary>
    public delegate void GetTouchTimeDataCompletedEventHandler(object sender, GetTouchTimeDataCompletedEventArgs e);
    public class GetTouchTimeDataCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetTouchTimeDataCompletedEventArgs cannot subscribe to this DataSet
    /// delegate.
    /// </summary>
    public delegate void GetTouchTimeDataSetCompletedEventHandler(object sender, GetTouchTimeDataSetCompletedEventArgs e);
    public class GetTouchTimeDataSetCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeDataSetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to SaveTouchTimeInfoForQuoteCompletedEventHandler further
    /// down.
    /// </summary>
    public delegate void GetTouchTimeInfoForQuoteCompletedEventHandler(object sender, GetTouchTimeInfoForQuoteCompletedEventArgs e);
    public class GetTouchTimeInfoForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeInfoForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the Delete and Update TouchTimePricing delegates.
    /// </summary>
    public delegate void GetTouchTimePricingCompletedEventHandler(object sender, GetTouchTimePricingCompletedEventArgs e);
    public class GetTouchTimePricingCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimePricingCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the GetAllTouchTimeRelationships delegate, and their args
    /// classes are siblings.
    /// </summary>
    public delegate void GetTouchTimeRelationshipsCompletedEventHandler(object sender, GetTouchTimeRelationshipsCompletedEventArgs e);
    public class GetTouchTimeRelationshipsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeRelationshipsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so the GetTrainingData handler reads only Error, Cancelled
    /// and UserState.
    /// </summary>
    public delegate void GetTrainingDataCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate has no relation to the GetPreferencesGlobalChangesTranslations delegate above.
    /// </summary>
    public delegate void GetTranslatedPrefsGlobalChangesCompletedEventHandler(object sender, GetTranslatedPrefsGlobalChangesCompletedEventArgs e);
    public class GetTranslatedPrefsGlobalChangesCompletedEventArgs : AsyncCompletedEventArgs { internal GetTranslatedPrefsGlobalChangesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes derived args, while GetTwoStepCompanyName below takes base args.
    /// </summary>
    public delegate void GetTwoStepCompaniesForClientsCompletedEventHandler(object sender, GetTwoStepCompaniesForClientsCompletedEventArgs e);
    public class GetTwoStepCompaniesForClientsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTwoStepCompaniesForClientsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so a method written for it also binds to the derived-typed
    /// TwoStep delegate above.
    /// </summary>
    public delegate void GetTwoStepCompanyNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This is the first of two GetUnavailableDates delegates, and each takes its own args class.
    /// </summary>
    public delegate void GetUnavailableDatesForResourceGroupCompletedEventHandler(object sender, GetUnavailableDatesForResourceGroupCompletedEventArgs e);
    public class GetUnavailableDatesForResourceGroupCompletedEventArgs : AsyncCompletedEventArgs { internal GetUnavailableDatesForResourceGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the ResourceGroup args does not fit this User delegate.
    /// </summary>
    public delegate void GetUnavailableDatesForUserCompletedEventHandler(object sender, GetUnavailableDatesForUserCompletedEventArgs e);
    public class GetUnavailableDatesForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetUnavailableDatesForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate and its Versioned counterpart below each have their own args class.
    /// </summary>
    public delegate void GetUserBusinessSegmentsCompletedEventHandler(object sender, GetUserBusinessSegmentsCompletedEventArgs e);
    public class GetUserBusinessSegmentsCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserBusinessSegmentsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetUserBusinessSegmentsCompletedEventArgs cannot subscribe to this
    /// Versioned delegate.
    /// </summary>
    public delegate void GetUserBusinessSegmentsVersionedCompletedEventHandler(object sender, GetUserBusinessSegmentsVersionedCompletedEventArgs e);
    public class GetUserBusinessSegmentsVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserBusinessSegmentsVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives GetUserCacheOptionsCompletedEventArgs, which carries only the base
    /// outcome.
    /// </summary>
    public delegate void GetUserCacheOptionsCompletedEventHandler(object sender, GetUserCacheOptionsCompletedEventArgs e);
    public class GetUserCacheOptionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserCacheOptionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, like the two GetUserDiscounts delegates after it.
    /// </summary>
    public delegate void GetUserClientNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes base args, so one method can handle this completion and the 2 variant
    /// below.
    /// </summary>
    public delegate void GetUserDiscountsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The signature matches the delegate above, yet this is a separate delegate type.
    /// </summary>
    public delegate void GetUserDiscounts2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Among the three GetUserDiscounts delegates, only this Versioned one takes a derived args
    /// class. A base-args handler written for the other two still binds here.
    /// </summary>
    public delegate void GetUserDiscountsVersionedCompletedEventHandler(object sender, GetUserDiscountsVersionedCompletedEventArgs e);
    public class GetUserDiscountsVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserDiscountsVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler for this delegate must take GetUserEmailCompletedEventArgs or a base type.
    /// </summary>
    public delegate void GetUserEmailCompletedEventHandler(object sender, GetUserEmailCompletedEventArgs e);
    public class GetUserEmailCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserEmailCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate and its Versioned counterpart take unrelated args classes.
    /// </summary>
    public delegate void GetUserGroupsCompletedEventHandler(object sender, GetUserGroupsCompletedEventArgs e);
    public class GetUserGroupsCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserGroupsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetUserGroupsCompletedEventArgs does not bind to this Versioned delegate.
    /// </summary>
    public delegate void GetUserGroupsVersionedCompletedEventHandler(object sender, GetUserGroupsVersionedCompletedEventArgs e);
    public class GetUserGroupsVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserGroupsVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetUserQuotePrintHeaderLastUpdateCompletedEventHandler below.
    /// </summary>
    public delegate void GetUserLastUpdateCompletedEventHandler(object sender, GetUserLastUpdateCompletedEventArgs e);
    public class GetUserLastUpdateCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserLastUpdateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so a GetUserMgtData handler gets no typed payload.
    /// </summary>
    public delegate void GetUserMgtDataCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes a derived args class, unlike the base-args GetSystemMarginSettings
    /// delegate.
    /// </summary>
    public delegate void GetUserMinMaxMarginsCompletedEventHandler(object sender, GetUserMinMaxMarginsCompletedEventArgs e);
    public class GetUserMinMaxMarginsCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserMinMaxMarginsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to the GetQuotePrintHeaders delegate; their args classes are
    /// siblings.
    /// </summary>
    public delegate void GetUserQuotePrintHeaderLastUpdateCompletedEventHandler(object sender, GetUserQuotePrintHeaderLastUpdateCompletedEventArgs e);
    public class GetUserQuotePrintHeaderLastUpdateCompletedEventArgs : AsyncCompletedEventArgs { internal GetUserQuotePrintHeaderLastUpdateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, as does the SetUserSecurityXML delegate further down, so one
    /// method fits both.
    /// </summary>
    public delegate void GetUserSecurityXMLCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes derived args, unlike the base-args TwoStepCompanyName delegate.
    /// </summary>
    public delegate void GetUsersToTwoStepCompaniesCompletedEventHandler(object sender, GetUsersToTwoStepCompaniesCompletedEventArgs e);
    public class GetUsersToTwoStepCompaniesCompletedEventArgs : AsyncCompletedEventArgs { internal GetUsersToTwoStepCompaniesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the Delete, Load and Save WorkflowGroup delegates, each of
    /// which has its own args class.
    /// </summary>
    public delegate void GetWorkflowGroupCompletedEventHandler(object sender, GetWorkflowGroupCompletedEventArgs e);
    public class GetWorkflowGroupCompletedEventArgs : AsyncCompletedEventArgs { internal GetWorkflowGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from SaveWorkflowUnavailableDatesCompletedEventHandler, and their
    /// args classes are unrelated.
    /// </summary>
    public delegate void GetWorkflowUnavailableDatesCompletedEventHandler(object sender, GetWorkflowUnavailableDatesCompletedEventArgs e);
    public class GetWorkflowUnavailableDatesCompletedEventArgs : AsyncCompletedEventArgs { internal GetWorkflowUnavailableDatesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives HasTemplatesCompletedEventArgs, which adds nothing to the base.
    /// </summary>
    public delegate void HasTemplatesCompletedEventHandler(object sender, HasTemplatesCompletedEventArgs e);
    public class HasTemplatesCompletedEventArgs : AsyncCompletedEventArgs { internal HasTemplatesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so an InitializeVersioning handler reads only the three base
    /// properties.
    /// </summary>
    public delegate void InitializeVersioningCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is distinct from the SaveInstallationCategoryList and
    /// GetInstallationCategories delegates.
    /// </summary>
    public delegate void InstallationCategoriesDeleteCompletedEventHandler(object sender, InstallationCategoriesDeleteCompletedEventArgs e);
    public class InstallationCategoriesDeleteCompletedEventArgs : AsyncCompletedEventArgs { internal InstallationCategoriesDeleteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args; an IsAlive handler learns the outcome from Error and
    /// Cancelled alone.
    /// </summary>
    public delegate void IsAliveCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// A handler for this delegate must take KeyExchangeCompletedEventArgs or a base type as its
    /// second parameter.
    /// </summary>
    public delegate void KeyExchangeCompletedEventHandler(object sender, KeyExchangeCompletedEventArgs e);
    /// <summary>
    /// The class adds no members, so UserState is the only caller-supplied value a handler can read
    /// from it.
    /// </summary>
    public class KeyExchangeCompletedEventArgs : AsyncCompletedEventArgs { internal KeyExchangeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the other Appointment-stem delegates, and each has its own
    /// args class.
    /// </summary>
    public delegate void LoadAppointmentsForContactsCompletedEventHandler(object sender, LoadAppointmentsForContactsCompletedEventArgs e);
    public class LoadAppointmentsForContactsCompletedEventArgs : AsyncCompletedEventArgs { internal LoadAppointmentsForContactsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives LoadEnvironmentInfoCompletedEventArgs, which carries only the base
    /// outcome.
    /// </summary>
    public delegate void LoadEnvironmentInfoCompletedEventHandler(object sender, LoadEnvironmentInfoCompletedEventArgs e);
    public class LoadEnvironmentInfoCompletedEventArgs : AsyncCompletedEventArgs { internal LoadEnvironmentInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the Delete and Save ResourceGroup delegates.
    /// </summary>
    public delegate void LoadResourceGroupsCompletedEventHandler(object sender, LoadResourceGroupsCompletedEventArgs e);
    public class LoadResourceGroupsCompletedEventArgs : AsyncCompletedEventArgs { internal LoadResourceGroupsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for GetWorkflowGroupCompletedEventArgs cannot subscribe to this Load
    /// delegate.
    /// </summary>
    public delegate void LoadWorkflowGroupCompletedEventHandler(object sender, LoadWorkflowGroupCompletedEventArgs e);
    public class LoadWorkflowGroupCompletedEventArgs : AsyncCompletedEventArgs { internal LoadWorkflowGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has its own args class, with no inheritance link to any other Workflow args
    /// class.
    /// </summary>
    public delegate void LoadWorkflowStatusCompletedEventHandler(object sender, LoadWorkflowStatusCompletedEventArgs e);
    public class LoadWorkflowStatusCompletedEventArgs : AsyncCompletedEventArgs { internal LoadWorkflowStatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so a NeedAUsername handler sees only Error, Cancelled and
    /// UserState.
    /// </summary>
    public delegate void NeedAUsernameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes base args, the same as NeedAUsername above, so one method fits both.
    /// </summary>
    public delegate void QuoteTaskHasAppointmentsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate pairs by name with AddLockCompletedEventHandler at the top, but their args
    /// classes are unrelated siblings.
    /// </summary>
    public delegate void RemoveLockCompletedEventHandler(object sender, RemoveLockCompletedEventArgs e);
    public class RemoveLockCompletedEventArgs : AsyncCompletedEventArgs { internal RemoveLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from RemoveUserToClientCompletedEventHandler just below.
    /// </summary>
    public delegate void RemoveUserCompletedEventHandler(object sender, RemoveUserCompletedEventArgs e);
    public class RemoveUserCompletedEventArgs : AsyncCompletedEventArgs { internal RemoveUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for RemoveUserCompletedEventArgs cannot subscribe to this delegate.
    /// </summary>
    public delegate void RemoveUserToClientCompletedEventHandler(object sender, RemoveUserToClientCompletedEventArgs e);
    public class RemoveUserToClientCompletedEventArgs : AsyncCompletedEventArgs { internal RemoveUserToClientCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, so a ResetPassword handler gets no typed payload.
    /// </summary>
    public delegate void ResetPasswordCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is separate from SaveAppointmentCancellationReasonsCompletedEventHandler
    /// below.
    /// </summary>
    public delegate void SaveAppointmentCompletedEventHandler(object sender, SaveAppointmentCompletedEventArgs e);
    public class SaveAppointmentCompletedEventArgs : AsyncCompletedEventArgs { internal SaveAppointmentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for SaveAppointmentCompletedEventArgs does not fit this delegate.
    /// </summary>
    public delegate void SaveAppointmentCancellationReasonsCompletedEventHandler(object sender, SaveAppointmentCancellationReasonsCompletedEventArgs e);
    public class SaveAppointmentCancellationReasonsCompletedEventArgs : AsyncCompletedEventArgs { internal SaveAppointmentCancellationReasonsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args and matches the Get and Delete AttributeSignOffDisclaimer
    /// delegates in signature.
    /// </summary>
    public delegate void SaveAttributeSignOffDisclaimerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes base args, the same as SaveClientToSalesRep below.
    /// </summary>
    public delegate void SaveClientCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The signature matches the delegate above, yet this is a separate type.
    /// </summary>
    public delegate void SaveClientToSalesRepCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes derived args, unlike the base-args SaveClient delegates above.
    /// </summary>
    public delegate void SaveInstallationCategoryListCompletedEventHandler(object sender, SaveInstallationCategoryListCompletedEventArgs e);
    public class SaveInstallationCategoryListCompletedEventArgs : AsyncCompletedEventArgs { internal SaveInstallationCategoryListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from the Delete and GetInstallationChargesAll delegates.
    /// </summary>
    public delegate void SaveInstallationChargesCompletedEventHandler(object sender, SaveInstallationChargesCompletedEventArgs e);
    public class SaveInstallationChargesCompletedEventArgs : AsyncCompletedEventArgs { internal SaveInstallationChargesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for GetQuoteWFInfoCompletedEventArgs cannot subscribe to this Save delegate.
    /// </summary>
    public delegate void SaveQuoteWFInfoCompletedEventHandler(object sender, SaveQuoteWFInfoCompletedEventArgs e);
    public class SaveQuoteWFInfoCompletedEventArgs : AsyncCompletedEventArgs { internal SaveQuoteWFInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has its own args class, unrelated to the Delete and Load ResourceGroup args
    /// classes.
    /// </summary>
    public delegate void SaveResourceGroupCompletedEventHandler(object sender, SaveResourceGroupCompletedEventArgs e);
    public class SaveResourceGroupCompletedEventArgs : AsyncCompletedEventArgs { internal SaveResourceGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from DeleteTaskCompletedEventHandler, and their args classes are
    /// siblings.
    /// </summary>
    public delegate void SaveTaskCompletedEventHandler(object sender, SaveTaskCompletedEventArgs e);
    public class SaveTaskCompletedEventArgs : AsyncCompletedEventArgs { internal SaveTaskCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has no relation to GetTouchTimeInfoForQuoteCompletedEventHandler.
    /// </summary>
    public delegate void SaveTouchTimeInfoForQuoteCompletedEventHandler(object sender, SaveTouchTimeInfoForQuoteCompletedEventArgs e);
    public class SaveTouchTimeInfoForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal SaveTouchTimeInfoForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the first of three SaveUnavailableDates delegates here, each with its own args
    /// class.
    /// </summary>
    public delegate void SaveUnavailableDatesForResourceGroupCompletedEventHandler(object sender, SaveUnavailableDatesForResourceGroupCompletedEventArgs e);
    public class SaveUnavailableDatesForResourceGroupCompletedEventArgs : AsyncCompletedEventArgs { internal SaveUnavailableDatesForResourceGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for the ResourceGroup args does not bind to this User delegate.
    /// </summary>
    public delegate void SaveUnavailableDatesForUserCompletedEventHandler(object sender, SaveUnavailableDatesForUserCompletedEventArgs e);
    public class SaveUnavailableDatesForUserCompletedEventArgs : AsyncCompletedEventArgs { internal SaveUnavailableDatesForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives SaveUserContactTypeCompletedEventArgs, which adds nothing to the base.
    /// </summary>
    public delegate void SaveUserContactTypeCompletedEventHandler(object sender, SaveUserContactTypeCompletedEventArgs e);
    public class SaveUserContactTypeCompletedEventArgs : AsyncCompletedEventArgs { internal SaveUserContactTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from RemoveUserCompletedEventHandler and from the GetAllUsers
    /// delegate.
    /// </summary>
    public delegate void SaveUsersCompletedEventHandler(object sender, SaveUsersCompletedEventArgs e);
    public class SaveUsersCompletedEventArgs : AsyncCompletedEventArgs { internal SaveUsersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate and the SaveWorkflowGroup delegate below take unrelated args classes.
    /// </summary>
    public delegate void SaveWorkflowCompletedEventHandler(object sender, SaveWorkflowCompletedEventArgs e);
    public class SaveWorkflowCompletedEventArgs : AsyncCompletedEventArgs { internal SaveWorkflowCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for SaveWorkflowCompletedEventArgs cannot subscribe to this delegate.
    /// </summary>
    public delegate void SaveWorkflowGroupCompletedEventHandler(object sender, SaveWorkflowGroupCompletedEventArgs e);
    public class SaveWorkflowGroupCompletedEventArgs : AsyncCompletedEventArgs { internal SaveWorkflowGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from GetWorkflowUnavailableDatesCompletedEventHandler.
    /// </summary>
    public delegate void SaveWorkflowUnavailableDatesCompletedEventHandler(object sender, SaveWorkflowUnavailableDatesCompletedEventArgs e);
    public class SaveWorkflowUnavailableDatesCompletedEventArgs : AsyncCompletedEventArgs { internal SaveWorkflowUnavailableDatesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate takes base args, like GetUserSecurityXML, so one method can handle both
    /// completions.
    /// </summary>
    public delegate void SetUserSecurityXMLCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes base args, so a SumOfLineItems handler gets no typed payload.
    /// </summary>
    public delegate void SumOfLineItemsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate is distinct from TouchTimeInUseCompletedEventHandler just below.
    /// </summary>
    public delegate void TouchTimeDataInUseCompletedEventHandler(object sender, TouchTimeDataInUseCompletedEventArgs e);
    public class TouchTimeDataInUseCompletedEventArgs : AsyncCompletedEventArgs { internal TouchTimeDataInUseCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for TouchTimeDataInUseCompletedEventArgs does not fit this delegate.
    /// </summary>
    public delegate void TouchTimeInUseCompletedEventHandler(object sender, TouchTimeInUseCompletedEventArgs e);
    public class TouchTimeInUseCompletedEventArgs : AsyncCompletedEventArgs { internal TouchTimeInUseCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate has its own args class, unrelated to the other LineItem args classes.
    /// </summary>
    public delegate void UpdateLineItemDescriptionsCompletedEventHandler(object sender, UpdateLineItemDescriptionsCompletedEventArgs e);
    public class UpdateLineItemDescriptionsCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateLineItemDescriptionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate and its 1-suffixed counterpart below take separate args classes.
    /// </summary>
    public delegate void UpdatePlannedShipDatesCompletedEventHandler(object sender, UpdatePlannedShipDatesCompletedEventArgs e);
    public class UpdatePlannedShipDatesCompletedEventArgs : AsyncCompletedEventArgs { internal UpdatePlannedShipDatesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A method typed for UpdatePlannedShipDatesCompletedEventArgs cannot subscribe to this 1
    /// variant.
    /// </summary>
    public delegate void UpdatePlannedShipDates1CompletedEventHandler(object sender, UpdatePlannedShipDates1CompletedEventArgs e);
    public class UpdatePlannedShipDates1CompletedEventArgs : AsyncCompletedEventArgs { internal UpdatePlannedShipDates1CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The handler receives UpdateQuoteToScheduledStatusCompletedEventArgs, which carries only the
    /// base outcome.
    /// </summary>
    public delegate void UpdateQuoteToScheduledStatusCompletedEventHandler(object sender, UpdateQuoteToScheduledStatusCompletedEventArgs e);
    public class UpdateQuoteToScheduledStatusCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateQuoteToScheduledStatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is distinct from GetSchedulableHeldItemsForQuoteCompletedEventHandler.
    /// </summary>
    public delegate void UpdateSchedulableHeldItemsForQuoteCompletedEventHandler(object sender, UpdateSchedulableHeldItemsForQuoteCompletedEventArgs e);
    public class UpdateSchedulableHeldItemsForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateSchedulableHeldItemsForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This opens four UpdateTouchTime* delegates, each with its own args class.
    /// </summary>
    public delegate void UpdateTouchTimeCompletedEventHandler(object sender, UpdateTouchTimeCompletedEventArgs e);
    public class UpdateTouchTimeCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateTouchTimeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A handler typed for UpdateTouchTimeCompletedEventArgs does not bind to this Data delegate.
    /// </summary>
    public delegate void UpdateTouchTimeDataCompletedEventHandler(object sender, UpdateTouchTimeDataCompletedEventArgs e);
    public class UpdateTouchTimeDataCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateTouchTimeDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This delegate is separate from the Get and Delete TouchTimePricing delegates.
    /// </summary>
    public delegate void UpdateTouchTimePricingCompletedEventHandler(object sender, UpdateTouchTimePricingCompletedEventArgs e);
    public class UpdateTouchTimePricingCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateTouchTimePricingCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// This is the last args-typed delegate in the file. Like every delegate here, it accepts a
    /// handler declared with AsyncCompletedEventArgs or EventArgs as its second parameter.
    /// </summary>
    public delegate void UpdateTouchTimeRelationshipCompletedEventHandler(object sender, UpdateTouchTimeRelationshipCompletedEventArgs e);
    /// <summary>
    /// This class ends the run of args classes. Like each of them, it derives from
    /// AsyncCompletedEventArgs and adds only an internal constructor.
    /// </summary>
    public class UpdateTouchTimeRelationshipCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateTouchTimeRelationshipCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }

    public partial class SecureServices {

        private bool IsLocalFileSystemWebService(string url) {
            // A null or zero-length url returns false before parsing, because the Uri constructor
            // would throw on either. A whitespace-only string passes this check and reaches the
            // constructor below.
            if (((url == null) || (url == string.Empty))) {
                return false;
            }
            // The Uri constructor throws UriFormatException on relative or malformed text, and
            // nothing here catches it, so the exception reaches the caller. A local drive path
            // parses as a file URI with Port -1 and so ends in false.
            System.Uri wsUri = new System.Uri(url);
            // Port returns the explicit port or, if none is given, the scheme default: 80 for http
            // and 443 for https. Schemes without a default return -1. Since && short-circuits, the
            // host is compared only once the port test passes. The ordinal, case-insensitive
            // comparison accepts LOCALHOST but not a loopback address such as [::1].
            if (((wsUri.Port >= 1024) && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            // This line is reached by any parsed URL that fails either test, such as host
            // localhost on port 443, or a different host on port 8080.
            return false;
        }
    }
}
