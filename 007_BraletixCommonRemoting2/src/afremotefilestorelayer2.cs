/*
 * Forwards file-store calls to a remote afRemoteFileStoreLayer over .NET Remoting. Each public
 * method first runs InitializeRemoting. That reads InternalRemotingHost from the web.config
 * appSettings that ConfigurationSettings parses, registers an HTTP channel with binary formatting,
 * and maps afRemoteFileStoreLayer to a URL on that host. The method then creates the type, which
 * now yields a proxy, and returns the remote result unchanged.
 */
using System;
using System.Collections;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Remoting.Lifetime;
using System.Security.Permissions;
using Braletix.Common.Data.Utils;
using Braletix.Common.Remoting;
namespace Braletix.Common.Remoting2
{
    [Serializable()]
    public class afRemoteFilestoreLayer2: MarshalByRefObject
    {


        /// <summary>
        /// Later calls stop at the guard once the registration at the end has succeeded; an attempt
        /// that throws is repeated on the next call.
        /// </summary>
        public void InitializeRemoting()
        {
            if (RemotingConfiguration.IsWellKnownClientType(typeof(afRemoteFileStoreLayer)) == null)
            {
                var nvc = ConfigurationSettings.AppSettings;

                string remotingHost;
                if (nvc["InternalRemotingHost"] != null)
                {
                    remotingHost = nvc["InternalRemotingHost"].ToString();
                }
                else
                {
                    // A missing key, which includes the empty collection returned when web.config
                    // is absent or fails to parse, stops setup before any channel is registered.
                    throw new Exception(Environment.MachineName + ": InternalRemotingHost is not set in web.config");
                }

                IDictionary channelProperties = new Hashtable();
                channelProperties["name"] = "VelrevanRemoteFileChannel";

                channelProperties["clientConnectionLimit"] = 25; //set the client connection limit to 25


                // A channel already registered under this name is reused, and the properties built
                // above are then discarded.
                if (ChannelServices.GetChannel("VelrevanRemoteFileChannel") == null)
                {
                    var lbServer = new BinaryServerFormatterSinkProvider();
                    var objBinaryClientFormatterSink = new BinaryClientFormatterSinkProvider();
                    objBinaryClientFormatterSink.Next = new afResponseClosingSinkProvider();

                    var objBinaryChannel = new HttpChannel(channelProperties, objBinaryClientFormatterSink, lbServer);
                    // register the channel with the channel services
                    ChannelServices.RegisterChannel(objBinaryChannel, false);
                }

                // The URL is joined without a separator: a host value H gives
                // HafRemoteFileStoreLayer.rem, so the setting must end with its own separator.
                RemotingConfiguration.RegisterWellKnownClientType(typeof(afRemoteFileStoreLayer), remotingHost + "afRemoteFileStoreLayer.rem");

            }
        }

        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.Infrastructure)]
        public override object InitializeLifetimeService()
        {

            var lease = (ILease)base.InitializeLifetimeService();
            if (lease.CurrentState == LeaseState.Initial)
            {
                // A zero initial lease time gives an infinite lease, so the runtime never
                // disconnects this object for lease expiry.
                lease.InitialLeaseTime = TimeSpan.Zero;
            }
            return lease;

        }

        public FileStoreFileData InsertFile(string pFilename, string pViewname, string pPrimKey, string pConnectionString)
        {

            // Without the registration, the constructor below would build a local
            // afRemoteFileStoreLayer instead of a proxy to the remote host.
            InitializeRemoting();
            var proxyObject = new afRemoteFileStoreLayer();
            return proxyObject.InsertFile(pFilename, pViewname, pPrimKey, pConnectionString);

        }

        public void InsertFileData(FileStoreFileData pFile, byte[] pData, int pLength, bool pDone)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteFileStoreLayer();
            proxyObject.InsertFileData(pFile, pData, pLength, pDone);

        }

        public FileStoreFileData GetFile(string pViewname, string pPrimKey, string pConnectionString)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteFileStoreLayer();
            return proxyObject.GetFile(pViewname, pPrimKey, pConnectionString);

        }

        public byte[] GetFileData(FileStoreFileData pFile, long pOffsetPosition, int pMaxBufferSize)
        {

            InitializeRemoting();
            var proxyObject = new afRemoteFileStoreLayer();

            return proxyObject.GetFileData(pFile, pOffsetPosition, pMaxBufferSize);

        }

    }

}
