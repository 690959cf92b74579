Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Messaging

''' <summary>
''' Client sink for the HTTP remoting channels, chained after the binary formatter: it reads each
''' response into memory and closes it. Mono's HTTP channel leaves the response open, and Mono
''' frees a connection only when its response is closed, so without this sink a channel stops
''' after clientConnectionLimit calls.
''' </summary>
Public Class afResponseClosingSinkProvider
    Implements IClientChannelSinkProvider

    Public Property [Next] As IClientChannelSinkProvider Implements IClientChannelSinkProvider.Next

    Public Function CreateSink(ByVal channel As IChannelSender, ByVal url As String, ByVal remoteChannelData As Object) As IClientChannelSink Implements IClientChannelSinkProvider.CreateSink
        Return New Sink(Me.Next.CreateSink(channel, url, remoteChannelData))
    End Function

    Private Class Sink
        Implements IClientChannelSink

        Private ReadOnly mNext As IClientChannelSink

        Public Sub New(ByVal pNext As IClientChannelSink)
            mNext = pNext
        End Sub

        Public Sub ProcessMessage(ByVal msg As IMessage, ByVal requestHeaders As ITransportHeaders, ByVal requestStream As Stream, ByRef responseHeaders As ITransportHeaders, ByRef responseStream As Stream) Implements IClientChannelSink.ProcessMessage
            mNext.ProcessMessage(msg, requestHeaders, requestStream, responseHeaders, responseStream)
            Dim lCopy As New MemoryStream()
            Using responseStream
                responseStream.CopyTo(lCopy)
            End Using
            lCopy.Position = 0
            responseStream = lCopy
        End Sub

        Public Sub AsyncProcessRequest(ByVal sinkStack As IClientChannelSinkStack, ByVal msg As IMessage, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IClientChannelSink.AsyncProcessRequest
            mNext.AsyncProcessRequest(sinkStack, msg, headers, stream)
        End Sub

        ''' <summary>Never called: AsyncProcessRequest does not push this sink on the stack.</summary>
        Public Sub AsyncProcessResponse(ByVal sinkStack As IClientResponseChannelSinkStack, ByVal state As Object, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IClientChannelSink.AsyncProcessResponse
            Throw New NotSupportedException()
        End Sub

        Public Function GetRequestStream(ByVal msg As IMessage, ByVal headers As ITransportHeaders) As Stream Implements IClientChannelSink.GetRequestStream
            Return mNext.GetRequestStream(msg, headers)
        End Function

        Public ReadOnly Property NextChannelSink As IClientChannelSink Implements IClientChannelSink.NextChannelSink
            Get
                Return mNext
            End Get
        End Property

        Public ReadOnly Property Properties As IDictionary Implements IChannelSinkBase.Properties
            Get
                Return mNext.Properties
            End Get
        End Property
    End Class
End Class
