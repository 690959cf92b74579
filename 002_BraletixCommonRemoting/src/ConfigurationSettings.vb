' Reads the appSettings key/value pairs straight from the web.config file in the application's
' base folder, without going through the configuration system. It works out the file path, parses
' the XML, and copies each add element's key and value into a new collection. A missing file,
' root, section or malformed XML yields an empty or partly filled collection instead of an error.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Friend Class ConfigurationSettings
    ''' <summary>
    ''' Seelcts the appsettings from the application's web.config
    ''' </summary>
    Friend Shared ReadOnly Property AppSettings() As Specialized.NameValueCollection
        Get
            Dim lWebConfig As String, lXmlDocument As XmlDocument, lConfigurationNode As XmlNode, _
            lAppSettingsNode As XmlNode, lAppSettings As New Specialized.NameValueCollection, lXmlReader As XmlTextReader

            ' A base directory like "C:\site\bin\" becomes "C:\site\web.config", which is the
            ' parent of bin.
            lWebConfig = AppDomain.CurrentDomain.BaseDirectory.Replace("bin\", "web.config")
            ' When the base directory has no "bin\" segment, the Replace changes nothing, so the
            ' file name is appended to the folder instead.
            If Not lWebConfig.Contains("web.config") Then lWebConfig = Path.Combine(lWebConfig, "web.config")
            If Not File.Exists(lWebConfig) Then Return lAppSettings

            Try
                lXmlReader = New XmlTextReader(lWebConfig)
                ' With no resolver, external resources that the document references are not
                ' fetched while it loads.
                lXmlReader.XmlResolver = Nothing
                lXmlDocument = New XmlDocument
                lXmlDocument.Load(lXmlReader)

                lConfigurationNode = lXmlDocument.SelectSingleNode("configuration")
                If lConfigurationNode Is Nothing Then Return lAppSettings

                lAppSettingsNode = lConfigurationNode.SelectSingleNode("appSettings")
                If lAppSettingsNode Is Nothing Then Return lAppSettings

                For Each lChildNode As XmlNode In lAppSettingsNode.SelectNodes("add")
                    ' NameValueCollection.Add keeps duplicate keys, and reading such a key through
                    ' the indexer returns the values joined by commas.
                    lAppSettings.Add(lChildNode.Attributes("key").Value, lChildNode.Attributes("value").Value)
                Next
            Catch xException As XmlException
            Finally
                If lXmlReader IsNot Nothing Then lXmlReader.Close()
            End Try
            Return lAppSettings
        End Get
    End Property
End Class
