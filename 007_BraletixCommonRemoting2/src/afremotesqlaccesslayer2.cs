/*
 * Forwards SQL data operations to a remote afRemoteSqlAccessLayer over .NET Remoting, with the
 * same setup as the file-store wrapper but its own channel name and endpoint. InitializeRemoting
 * reads InternalRemotingHost from the web.config appSettings that ConfigurationSettings parses,
 * registers an HTTP channel with binary formatting, and maps afRemoteSqlAccessLayer to a URL on
 * that host. Every public method calls it and then creates the type, which then resolves to a
 * proxy. Each method passes its arguments and the remote result through unchanged.
 */
using System;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Lifetime;
using System.Security.Permissions;
using Braletix.Common.Remoting;

namespace Braletix.Common.Remoting2
{
    [Serializable()]
    public class afRemoteSqlAccessLayer2: MarshalByRefObject
    {
        /// <summary>
        /// Cache for the host read by RemotingHost; it stays null until that property is first
        /// read.
        /// </summary>
        private string gRemotingHost;

        private string RemotingHost
        {
            get
            {
                // The check is repeated on each read while the value is null or empty. As a
                // result, a key missing from web.config makes the file be parsed again every time,
                // and the property returns null rather than throwing.
                if (string.IsNullOrEmpty(gRemotingHost))
                {
                    var nvc = ConfigurationSettings.AppSettings;
                    gRemotingHost = nvc["InternalRemotingHost"];
                }

                return gRemotingHost;
            }
        }

        public void InitializeRemoting()
        {
            // The registration made at the end is what this guard tests, so only calls before a
            // successful registration do any setup; after a throw below, the next call tries
            // again.
            if (RemotingConfiguration.IsWellKnownClientType(typeof(afRemoteSqlAccessLayer)) == null)
            {
                var nvc = ConfigurationSettings.AppSettings;

                string remotingHost;
                if (nvc["InternalRemotingHost"] != null)
                {
                    remotingHost = nvc["InternalRemotingHost"].ToString();
                }
                else
                {
                    // Raised when the key is missing, which includes the empty collection that
                    // AppSettings returns when web.config is absent, lacks appSettings, or fails
                    // to parse.
                    throw new Exception(Environment.MachineName + ": InternalRemotingHost is not set in web.config");
                }


                System.Collections.IDictionary channelProperties = new System.Collections.Hashtable();
                // The name differs from the file-store channel's, so the lookup below does not
                // treat that channel as this one.
                channelProperties["name"] = "VelrevanRemoteDataChannel";

                channelProperties["clientConnectionLimit"] = 25; //set the client connection limit to 25


                // An existing channel of this name is reused, and the properties built above are
                // then discarded.
                if (System.Runtime.Remoting.Channels.ChannelServices.GetChannel("VelrevanRemoteDataChannel") == null)
                {
                    var lbServer = new System.Runtime.Remoting.Channels.BinaryServerFormatterSinkProvider();
                    var lbClient = new System.Runtime.Remoting.Channels.BinaryClientFormatterSinkProvider();
                    // Client messages are binary-serialized and then handed to
                    // afResponseClosingSinkProvider as the next sink in the client chain.
                    lbClient.Next = new afResponseClosingSinkProvider();

                    var hc = new System.Runtime.Remoting.Channels.Http.HttpChannel(channelProperties, lbClient, lbServer);


                    System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(hc, false);
                }

                // The URL is joined without a separator: a host value H gives
                // HafRemoteSqlAccessLayer.rem, so the setting must end with its own separator.
                RemotingConfiguration.RegisterWellKnownClientType(typeof(afRemoteSqlAccessLayer), remotingHost + "afRemoteSqlAccessLayer.rem");
            }

        }

        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.Infrastructure)]
        public override object InitializeLifetimeService()
        {
            var lease = (ILease)base.InitializeLifetimeService();
            if (lease.CurrentState == LeaseState.Initial)
            {
                // Only a lease still in its initial state can be changed; zero here means the
                // lease never expires, so the runtime does not disconnect this object for lease
                // timeout.
                lease.InitialLeaseTime = TimeSpan.Zero;
            }
            return lease;
        }


        public Braletix.Common.Data.Utils.DataTableSurrogate SqlAddData(string RecordSource, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, object>> InsertFields, string ConnectionString, Braletix.Common.Data.Columns.afSelectColumnCollection ColmnsToRetrieve, string UniqueViewName)
        {
            // Registration must come before the constructor. Otherwise the new call makes a local
            // afRemoteSqlAccessLayer instead of a proxy, and the method would run in this process.
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlAddData(RecordSource, InsertFields, ConnectionString, ColmnsToRetrieve, UniqueViewName);
        }

        /// <summary>
        /// Deletes by primary key; the overload below takes a filter string instead, and both
        /// return the remote method's int unchanged.
        /// </summary>
        public int SqlDelData(string RecordSource, Guid PrimKey, string ConnectionString)
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlDelData(RecordSource, PrimKey, ConnectionString);

        }

        public int SqlDelData(string RecordSource, string Filter, string ConnectionString)
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlDelData(RecordSource, Filter, ConnectionString);

        }

        /// <summary>
        /// Returns the surrogate produced by the remote call, not the Data passed in.
        /// </summary>
        public Braletix.Common.Data.Utils.DataTableSurrogate SqlBulkCopy(Braletix.Common.Data.Utils.DataTableSurrogate Data, string DestinationTableName, string ConnectionString, Braletix.Common.Data.afRecordSource afRecordSource, int Timeout)
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlBulkCopy(Data, DestinationTableName, ConnectionString, afRecordSource, Timeout);
        }

        public void SqlBulkInsert(Braletix.Common.Data.Utils.DataTableSurrogate Data, string DestinationTableName, string ConnectionString, int TimeOut)
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();
            proxyObject.SqlBulkInsert(Data, DestinationTableName, ConnectionString, TimeOut);
        }

        public Braletix.Common.Data.Utils.DataSetSurrogate SqlExecProcedure(Braletix.Common.Data.afProcedureCall ProcedureCall, string ConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlExecProcedure(ProcedureCall, ConnectionString);
        }

        /// <summary>
        /// The params array reaches the remote call as one array; calling with no procedure
        /// arguments passes an empty array, not null.
        /// </summary>
        public Braletix.Common.Data.Utils.DataSetSurrogate SqlExecProcedures(string ConnectionString, params Braletix.Common.Data.afProcedureCall[] ProcedureCalls)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlExecProcedures(ConnectionString, ProcedureCalls);
        }

        public object SqlGetDataScalar(Braletix.Common.Data.afRecordSource RecordSource, string ConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlGetDataScalar(RecordSource, ConnectionString);
        }

        public int SqlGetRecordCount(string ViewName, string ConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlGetRecordCount(ViewName, ConnectionString);
        }

        public Braletix.Common.Data.Utils.DataTableSurrogate SqlGetData(Braletix.Common.Data.afRecordSource RecordSource, string ConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlGetData(RecordSource, ConnectionString);
        }

        public Braletix.Common.Data.Utils.DataTableSurrogate SqlGetReportData(Braletix.Common.Data.afReportRecordSourceCollection pReportRecordSources, string pRSID, string ConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlGetReportData(pReportRecordSources, pRSID, ConnectionString);
        }

        public Braletix.Common.Data.Utils.DataTableSurrogate SqlGetRecordSourceSchema(Braletix.Common.Data.afRecordSource RecordSource, string ConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlGetRecordSourceSchema(RecordSource, ConnectionString);
        }

        public Braletix.Common.Data.Utils.DataTableSurrogate SqlGetSchema(string ConnectionString, string ViewName)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlGetSchema(ConnectionString, ViewName);

        }

        public Braletix.Common.Data.Utils.DataTableSurrogate SqlPutData(string RecordSource, System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<string, object>> SetFields, string PrimKey, string TimeStamp, string ConnectionString, Braletix.Common.Data.Columns.afSelectColumnCollection ColumnsToRetrieve, string UniqueViewName)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            return proxyObject.SqlPutData(RecordSource, SetFields, PrimKey, TimeStamp, ConnectionString, ColumnsToRetrieve, UniqueViewName);
        }

        public void SqlChangePassword(string ConnectionString, string pPassword)
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            proxyObject.SqlChangePassword(ConnectionString, pPassword);

        }

        /// <summary>
        /// Returns nothing; any failure reaches the caller only as an exception propagated from the
        /// remote call.
        /// </summary>
        public void SqlTestConnection(string ConnectionString)
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            proxyObject.SqlTestConnection(ConnectionString);
        }

        /// <summary>
        /// Even this call with no arguments goes through InitializeRemoting, so it too throws when
        /// InternalRemotingHost is not configured.
        /// </summary>
        public void ClearCache()
        {
            InitializeRemoting();
            var proxyObject = new afRemoteSqlAccessLayer();

            proxyObject.ClearCache();
        }

    }

}
