/*
 * Tests ManagementService, first by calling it directly and then through a WCF host on a free
 * loopback port. The helpers write a policy with one Root/Storage/Index value and associate it
 * with a tag or an endpoint. They also run scalar SQL. The first test follows an endpoint through
 * registration, state, policies, confirmation, task reporting and versions. The second checks how
 * errors reach a client as FaultException<ServiceFault> under ExceptionShieldingAttribute.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.ServiceModel.Description;
using EvneNo.ClientSettings.Core;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Services;
using EvneNo.Services.Management;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.WCF;
using Xunit;

namespace EvneNo.Tests.Services
{
    public class ManagementServiceTests
    {
        /// <summary>
        /// Builds a policy with a local container and one value at Root/Storage/Index and stores
        /// its XML under a new GUID id with the given priority. Then it associates the policy with
        /// elementId as a tag or an endpoint, according to type.
        /// </summary>
        private static void InsertPolicy(DataHelper db, int priority, string value, int elementId, DataAssociationType type)
        {
            var policy = new Policy();
            policy.Containers.Add(new PolicyContainer { ContainerType = ContainerType.Local });
            policy.CreateSettingByPath("Root/Storage", "Index").Values.Add(value);

            var id = Guid.NewGuid().ToString();
            var insert = new SqlInsert(DbSchema.Policies);
            insert.AddField(DbSchema.Policies.Id, id);
            insert.AddField(DbSchema.Policies.Name, "policy " + value);
            insert.AddField(DbSchema.Policies.Definition, policy.ToXmlString());
            insert.AddField(DbSchema.Policies.Priority, priority);
            db.ExecuteNonQuery(insert);

            insert = new SqlInsert(DbSchema.PolicyAssociations);
            insert.AddField(DbSchema.PolicyAssociations.PolicyId, id);
            insert.AddField(DbSchema.PolicyAssociations.ElementId, elementId);
            insert.AddField(DbSchema.PolicyAssociations.Type, (int)type);
            db.ExecuteNonQuery(insert);
        }

        private static int? Scalar(DataHelper db, string sql, params object[] args)
        {
            // ExecuteNIntScalar gives a nullable int. Callers use .Value where a row must exist.
            return db.ExecuteNIntScalar(new SqlSimpleClause(string.Format(sql, args)));
        }

        [Fact]
        public void EndpointRegistersGetsItsMergedPoliciesConfirmsThemAndReportsTasks()
        {
            var service = new ManagementService();
            string host = "host " + Guid.NewGuid().ToString("N"), tag = "tag " + Guid.NewGuid().ToString("N");
            Guid taskId = Guid.NewGuid();
            using (var db = new DataHelper())
            {
                var insert = new SqlInsert(DbSchema.Tags, true);
                insert.AddField(DbSchema.Tags.Name, tag);
                // ExecuteIntScalar on the tag insert gives the tag's id, which the priority-2 tag
                // policy is associated with.
                InsertPolicy(db, 2, "from tag", db.ExecuteIntScalar(insert), DataAssociationType.Tag);
                db.ExecuteNonQuery(new SqlSimpleClause(string.Format("INSERT INTO ClientTasks (Id, Name) VALUES ('{0}', 'Search')", taskId)));
            }

            // Registering with the tag's name makes the endpoint a member of that tag.
            Guid id = service.RequestGuid(host, new[] { "10.1.2.3" }, new[] { "00-11-22-33-44-55" }, "Windows", tag);
            // A second request with the host name in upper case must return the same id. Across
            // both calls only two address rows are stored, and the null MAC list keeps the first
            // MAC.
            Assert.Equal(id, service.RequestGuid(host.ToUpper(), new[] { "10.1.2.3", "fe80::12", "10.1.2.4" }, null, null, tag));
            int endpointId;
            using (var db = new DataHelper())
            {
                endpointId = Scalar(db, "SELECT Id FROM Endpoints WHERE RegisteredId = '{0}'", id).Value;
                Assert.Equal(2, Scalar(db, "SELECT COUNT(*) FROM EndpointsIps WHERE EndpointId = {0}", endpointId));
                Assert.Equal(1, Scalar(db, "SELECT COUNT(*) FROM EndpointsMacs WHERE EndpointId = {0}", endpointId));
                Assert.Equal(1, Scalar(db, "SELECT COUNT(*) FROM TagsEndpoints JOIN Tags ON Tags.Id = TagId WHERE EndpointId = {0} AND Name = '{1}'", endpointId, tag));
                // An endpoint policy with priority 1 is added beside the tag's priority-2 policy.
                InsertPolicy(db, 1, "own", endpointId, DataAssociationType.Endpoint);
            }
            // Unconfirmed policies show as HasPolicies.
            Assert.Equal(EndpointState.HasPolicies, service.GetClientState(id, "2.1.0"));

            string[] policies = service.GetPolicies(id);
            // The first returned policy holds 'own', so the endpoint's priority-1 policy comes
            // ahead of the tag's.
            Assert.Equal("own", Policy.FromXmlString(policies[0]).FindPolicySettingByPath("Root/Storage/Index").Values[0]);

            service.ConfirmPolicies(id);
            // Confirming clears the state. Both policies' rows then record their current version
            // as applied.
            Assert.Equal(EndpointState.None, service.GetClientState(id, "2.1.0"));
            service.ReportTaskState(id, taskId, TaskHistoryState.Executed);
            using (var db = new DataHelper())
            {
                Assert.Equal(2, Scalar(db, "SELECT COUNT(*) FROM EndpointsPolicies JOIN Policies ON Policies.Id = PolicyId WHERE EndpointId = {0} AND AppliedVersion = Policies.Version", endpointId));
                Assert.Equal((int)TaskHistoryState.Executed, Scalar(db, "SELECT LastRunState FROM EndpointsTasks WHERE EndpointId = {0} AND TaskId = '{1}'", endpointId, taskId));
                // The client version sent with GetClientState and the platform sent at
                // registration are stored on the endpoint.
                Assert.Equal(1, Scalar(db, "SELECT COUNT(*) FROM Endpoints WHERE Id = {0} AND ClientVersion = '2.1.0' AND Platform = 'Windows'", endpointId));

                // LatestSoftwareVersion is emptied first, so GetVersions sees only this row. Its
                // Url must end with the file name.
                db.ExecuteNonQuery(new SqlSimpleClause("DELETE FROM LatestSoftwareVersion; INSERT INTO LatestSoftwareVersion (EntVersion, FileName) VALUES ('2;1;5', 'client.exe')"));
            }
            VersionInfo versions = service.GetVersions();
            Assert.Equal("2;1;5", versions.Version);
            Assert.EndsWith("/client.exe", versions.Url);

            // An unknown id gives a fault with IdNotFound in its detail.
            var fault = Assert.Throws<FaultException<ServiceFault>>(() => service.GetPolicies(Guid.NewGuid()));
            Assert.Equal(ErrorCode.IdNotFound, fault.Detail.Code);
        }

        [Fact]
        public void FaultsReachTheCallerAsTheContractsServiceFaultThroughTheManagementPolicy()
        {
            // A listener on port 0 gets a free port from the system. That port is released and
            // then used for the service host.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var address = string.Format("http://127.0.0.1:{0}/Services/ManagementService.svc", ((IPEndPoint)listener.LocalEndpoint).Port);
            listener.Stop();

            var host = new ServiceHost(typeof(ManagementService), new Uri(address));
            host.AddServiceEndpoint(typeof(IManagementService), new BasicHttpBinding(), "");
            // With this behaviour, service exceptions reach the client as
            // FaultException<ServiceFault>.
            host.Description.Behaviors.Add(new ExceptionShieldingAttribute());
            // Mono's help page listener leaves a completed TransactionScope on the thread that closes the host.
            host.Description.Behaviors.Find<ServiceDebugBehavior>().HttpHelpPageEnabled = false;
            host.Open();
            try
            {
                var client = new ChannelFactory<IManagementService>(new BasicHttpBinding(), address).CreateChannel();

                // an InformationException is told to the caller (NotifyRethrow), other exceptions are hidden (None)
                var fault = Assert.Throws<FaultException<ServiceFault>>(() => client.RequestGuid("host", new[] { "10.1.2.300" }, null, null, null));
                // An address part above 255 gives a Generic fault carrying the service's own
                // message.
                Assert.Equal(ErrorCode.Generic, fault.Detail.Code);
                Assert.Equal("The '10.1.2.300' address has an invalid format.", fault.Message);
                fault = Assert.Throws<FaultException<ServiceFault>>(() => client.RequestGuid(null, null, null, null, null));
                // Null arguments fail without the word null reaching the fault message.
                Assert.DoesNotContain("null", fault.Message);
                // IdNotFound comes through the host just as it does in the direct call.
                fault = Assert.Throws<FaultException<ServiceFault>>(() => client.GetClientState(Guid.NewGuid(), "2.1.0"));
                Assert.Equal(ErrorCode.IdNotFound, fault.Detail.Code);
            }
            finally
            {
                // The host is closed whether or not the assertions pass.
                host.Close();
            }
        }
    }
}
