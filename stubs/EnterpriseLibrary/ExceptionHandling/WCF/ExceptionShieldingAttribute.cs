// Stand-in for Enterprise Library's WCF exception shielding (ExceptionHandling.WCF): an exception that a service
// operation throws goes through the exception policy that the attribute names (ExceptionPolicy), and reaches the caller
// as the operation's fault contract type (its first [FaultContract]); a FaultException passes unchanged. The fault's
// reason: the policy's new exception (ThrowNewException), the exception itself (NotifyRethrow), else a general message.
// Mono's WCF does not apply the behaviours given as attributes on a contract interface: the config file's service
// behaviour <exceptionShielding /> (ExceptionShieldingElement) applies them.
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Configuration;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;

namespace Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.WCF
{
    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Interface)]
    public class ExceptionShieldingAttribute : Attribute, IServiceBehavior, IContractBehavior
    {
        public const string DefaultExceptionPolicy = "WCF Exception Shielding";

        public ExceptionShieldingAttribute()
            : this(DefaultExceptionPolicy)
        {
        }

        public ExceptionShieldingAttribute(string exceptionPolicyName)
        {
            ExceptionPolicyName = exceptionPolicyName;
        }

        public string ExceptionPolicyName { get; set; }

        /// <summary>
        /// Shields every endpoint by its contract's own attribute, else by this one.
        /// </summary>
        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
            foreach (ServiceEndpoint endpoint in serviceDescription.Endpoints)
            {
                if (endpoint.Contract.Behaviors.Find<ExceptionShieldingAttribute>() == null)
                    endpoint.Contract.Behaviors.Add(endpoint.Contract.ContractType.GetCustomAttributes(typeof(ExceptionShieldingAttribute), true)
                        .Cast<ExceptionShieldingAttribute>().FirstOrDefault() ?? this);
            }
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase,
            Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters)
        {
        }

        public void ApplyDispatchBehavior(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
        }

        public void Validate(ContractDescription contractDescription, ServiceEndpoint endpoint)
        {
        }

        public void AddBindingParameters(ContractDescription contractDescription, ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
        {
        }

        public void ApplyClientBehavior(ContractDescription contractDescription, ServiceEndpoint endpoint, ClientRuntime clientRuntime)
        {
        }

        public void ApplyDispatchBehavior(ContractDescription contractDescription, ServiceEndpoint endpoint, DispatchRuntime dispatchRuntime)
        {
            dispatchRuntime.ChannelDispatcher.ErrorHandlers.Add(new ExceptionShieldingErrorHandler(ExceptionPolicyName, contractDescription));
        }
    }

    internal class ExceptionShieldingErrorHandler : IErrorHandler
    {
        public const string GeneralMessage = "An error has occurred while consuming this service. Please contact your administrator for more information.";

        private readonly string policyName;
        private readonly ContractDescription contract;

        public ExceptionShieldingErrorHandler(string policyName, ContractDescription contract)
        {
            this.policyName = policyName;
            this.contract = contract;
        }

        public bool HandleError(Exception error)
        {
            return true;
        }

        public void ProvideFault(Exception error, MessageVersion version, ref Message fault)
        {
            if (error is FaultException)
                return;

            Exception exceptionToThrow;
            bool rethrow = ExceptionPolicy.HandleException(error, policyName, out exceptionToThrow);
            var reason = new FaultReason(exceptionToThrow != null ? exceptionToThrow.Message : rethrow ? error.Message : GeneralMessage);

            string action = OperationContext.Current == null ? null : OperationContext.Current.IncomingMessageHeaders.Action;
            FaultDescription faultDescription = contract.Operations.Where(operation => operation.Messages[0].Action == action)
                .SelectMany(operation => operation.Faults).FirstOrDefault();

            FaultException faultException = faultDescription == null ? new FaultException(reason)
                : (FaultException)Activator.CreateInstance(typeof(FaultException<>).MakeGenericType(faultDescription.DetailType),
                    Activator.CreateInstance(faultDescription.DetailType), reason);
            fault = Message.CreateMessage(version, faultException.CreateMessageFault(),
                faultDescription == null ? faultException.Action : faultDescription.Action);
        }
    }

    /// <summary>
    /// The config file's service behaviour <exceptionShielding />: shields the service's endpoints by their contracts' attributes.
    /// </summary>
    public class ExceptionShieldingElement : BehaviorExtensionElement
    {
        public override Type BehaviorType
        {
            get { return typeof(ExceptionShieldingAttribute); }
        }

        protected override object CreateBehavior()
        {
            return new ExceptionShieldingAttribute();
        }
    }
}
