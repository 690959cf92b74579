// Stand-in for the ASP.NET host (IIS, or Mono's xsp4, which cannot start on Mono 6.8) of a web
// application that serves remoting objects: it reads the application's web.config, registers the
// well-known services of its system.runtime.remoting section and serves them over HTTP with the
// binary formatter, in an application domain based in the web application's folder (bin\ holds
// the libraries), as ASP.NET would.
//   RemotingHost.exe <web application folder> <address> <port> [--parent <pid>]  (ends with that process)
using System;
using System.Collections;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Serialization.Formatters;
using System.Threading;
using System.Xml;

namespace RemotingHost
{
    public class Site : MarshalByRefObject
    {
        static int Main(string[] args)
        {
            int parent = Array.IndexOf(args, "--parent");
            if (parent >= 0)
            {
                int pid = int.Parse(args[parent + 1]);
                new Thread(() => { while (Alive(pid)) Thread.Sleep(1000); Environment.Exit(0); }) { IsBackground = true }.Start();
            }
            if (args.Length < 3) { Console.Error.WriteLine("usage: RemotingHost.exe <web application folder> <address> <port>"); return 2; }
            string root = Path.GetFullPath(args[0]) + Path.DirectorySeparatorChar;
            var setup = new AppDomainSetup { ApplicationBase = root, PrivateBinPath = "bin", ConfigurationFile = Path.Combine(root, "web.config") };
            var domain = AppDomain.CreateDomain("site", null, setup);
            var site = (Site)domain.CreateInstanceFromAndUnwrap(typeof(Site).Assembly.Location, typeof(Site).FullName);
            site.Start(setup.ConfigurationFile, args[1], int.Parse(args[2]));
            Console.WriteLine("listening on http://" + args[1] + ":" + args[2] + "/");
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        public void Start(string config, string address, int port)
        {
            var doc = new XmlDocument();
            doc.Load(config);
            foreach (XmlElement service in doc.SelectNodes("/configuration/system.runtime.remoting/application/service/wellknown"))
            {
                var type = Type.GetType(service.GetAttribute("type"), true);
                var mode = (WellKnownObjectMode)Enum.Parse(typeof(WellKnownObjectMode), service.GetAttribute("mode"));
                RemotingConfiguration.RegisterWellKnownServiceType(type, service.GetAttribute("objectUri"), mode);
            }
            var formatter = new BinaryServerFormatterSinkProvider();
            var filter = doc.SelectSingleNode("//serverProviders/formatter/@typeFilterLevel");
            if (filter != null) formatter.TypeFilterLevel = (TypeFilterLevel)Enum.Parse(typeof(TypeFilterLevel), filter.Value);
            IDictionary properties = new Hashtable { { "port", port }, { "bindTo", address }, { "name", "site" } };
            ChannelServices.RegisterChannel(new HttpChannel(properties, new BinaryClientFormatterSinkProvider(), formatter), false);
        }

        static bool Alive(int pid)
        {
            try { return !System.Diagnostics.Process.GetProcessById(pid).HasExited; } catch (ArgumentException) { return false; }
        }

        public override object InitializeLifetimeService() { return null; }
    }
}
