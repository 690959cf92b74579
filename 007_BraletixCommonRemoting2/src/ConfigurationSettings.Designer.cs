using System;
using System.Collections.Specialized;
using System.IO;
using System.Xml;

namespace Braletix.Common.Remoting2
{
    class ConfigurationSettings
    {
        internal static NameValueCollection AppSettings
        {
            get
            {
                string xmlFile;
                XmlNode configNode;
                XmlNode settingsSection;
                NameValueCollection ret;

                xmlFile = AppDomain.CurrentDomain.BaseDirectory.Replace("bin" + Path.DirectorySeparatorChar, "web.config");
                ret = new NameValueCollection();

                if (File.Exists(xmlFile) == false)
                {
                    return ret;
                }

                try
                {
                    XmlDocument doc = new XmlDocument();
                    doc.XmlResolver = null;
                    using (XmlTextReader xtr = new XmlTextReader(xmlFile))
                    {
                        xtr.XmlResolver = null;
                        doc.Load(xtr);
                    }
                    //access config-definition with configuration-element
                    configNode = doc.SelectSingleNode("configuration");

                    if (configNode == null)
                    {
                        return ret;
                    }

                    settingsSection = configNode.SelectSingleNode("appSettings");

                    if (settingsSection == null)
                    {
                        return ret;
                    }

                    XmlNodeList nodes = settingsSection.SelectNodes("add");

                    foreach (XmlNode node in nodes)
                    {
                        ret.Add(node.Attributes["key"].Value, node.Attributes["value"].Value);
                    }

                }
                catch (XmlException)
                {
                }

                return ret;
            }
        }


    }
}
