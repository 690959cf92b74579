''' <summary>
''' Builds a new collection from the appSettings add elements of web.config in the application base
''' directory on each access, returning it empty when the file, its configuration or appSettings
''' node is absent, or the XML is malformed.
''' </summary>
Friend Class ConfigurationSettings

    Friend Shared ReadOnly Property AppSettings() As Collections.Specialized.NameValueCollection
        Get
            Dim configFile As String = AppDomain.CurrentDomain.BaseDirectory & "web.config"
            Dim settingsCollection As New Specialized.NameValueCollection
            If Not IO.File.Exists(configFile) Then
                Return settingsCollection
            End If
            Try
                Dim xmlDoc As New Xml.XmlDocument
                Using reader As New Xml.XmlTextReader(configFile)
                    ' With no resolver, loading does not fetch external entities or DTDs.
                    reader.XmlResolver = Nothing
                    xmlDoc.Load(reader)
                End Using

                Dim config As Xml.XmlNode = xmlDoc.SelectSingleNode("configuration")

                ' Get the configuration node
                If config Is Nothing Then Return settingsCollection

                Dim app As Xml.XmlNode = config.SelectSingleNode("appSettings")

                ' Get the AppSettings node
                If app Is Nothing Then Return settingsCollection

                Dim nodes As Xml.XmlNodeList = app.SelectNodes("add")

                ' load the key and value for each .configuration\ appSettings\add node.
                For Each child As Xml.XmlNode In nodes
                    ' Add appends, so a repeated key yields comma-joined values; an element
                    ' lacking a key or value attribute raises NullReferenceException, which is not
                    ' caught below.
                    settingsCollection.Add(child.Attributes("key").Value, child.Attributes("value").Value)
                Next
            Catch ex As Xml.XmlException

            End Try
            ' An XmlException can only arise in Load, before any pair is added, so malformed XML
            ' returns an empty collection.
            Return settingsCollection
        End Get
    End Property

End Class
