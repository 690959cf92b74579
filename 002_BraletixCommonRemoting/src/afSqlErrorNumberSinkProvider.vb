Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Messaging

''' <summary>
''' Server sink for the HTTP remoting channel (web.config), chained after the binary formatter: a
''' SqlException serializes its Errors as null, so its Number would reach the client as 0. The sink
''' keeps the number in the exception's Data ("SqlErrorNumber"), where afSqlAccessLayer reads it.
''' </summary>
Public Class afSqlErrorNumberSinkProvider
    Implements IServerChannelSinkProvider

    ''' <summary>
    ''' .NET Remoting creates a provider from configuration through this (IDictionary, ICollection)
    ''' signature, and both arguments are ignored.
    ''' </summary>
    Public Sub New(ByVal properties As IDictionary, ByVal providerData As ICollection)
    End Sub

    ''' <summary>
    ''' The channel sets this to the provider that follows in the chain, and CreateSink needs it to
    ''' be set.
    ''' </summary>
    Public Property [Next] As IServerChannelSinkProvider Implements IServerChannelSinkProvider.Next

    Public Function CreateSink(ByVal channel As IChannelReceiver) As IServerChannelSink Implements IServerChannelSinkProvider.CreateSink
        ' The sink built by the next provider is wrapped, so this sink sees each call and its
        ' reply around the sinks after it.
        Return New Sink(Me.Next.CreateSink(channel))
    End Function

    ''' <summary>
    ''' This provider adds no channel data.
    ''' </summary>
    Public Sub GetChannelData(ByVal channelData As IChannelDataStore) Implements IServerChannelSinkProvider.GetChannelData
    End Sub

    Private Class Sink
        Implements IServerChannelSink

        Private ReadOnly mNext As IServerChannelSink

        Public Sub New(ByVal pNext As IServerChannelSink)
            mNext = pNext
        End Sub

        Public Function ProcessMessage(ByVal sinkStack As IServerChannelSinkStack, ByVal requestMsg As IMessage, ByVal requestHeaders As ITransportHeaders, ByVal requestStream As Stream, ByRef responseMsg As IMessage, ByRef responseHeaders As ITransportHeaders, ByRef responseStream As Stream) As ServerProcessing Implements IServerChannelSink.ProcessMessage
            ' The call is passed on first, because only after the next sink returns does
            ' responseMsg hold the method's return message with any exception.
            Dim lProcessing = mNext.ProcessMessage(sinkStack, requestMsg, requestHeaders, requestStream, responseMsg, responseHeaders, responseStream)
            ' A reply that is not an IMethodReturnMessage, or one without an exception, leaves
            ' lException Nothing, so the loop does nothing.
            Dim lReturn = TryCast(responseMsg, IMethodReturnMessage)
            Dim lException = If(lReturn Is Nothing, Nothing, lReturn.Exception)
            ' The whole inner-exception chain is walked, so a SqlException wrapped in another
            ' exception is also tagged.
            Do While lException IsNot Nothing
                Dim lSqlException = TryCast(lException, SqlException)
                ' Number comes from the first error, so it is only read when Errors is not empty.
                If lSqlException IsNot Nothing AndAlso lSqlException.Errors.Count > 0 Then lSqlException.Data("SqlErrorNumber") = lSqlException.Number
                lException = lException.InnerException
            Loop
            ' The next sink's processing result is returned unchanged.
            Return lProcessing
        End Function

        ''' <summary>Never called: ProcessMessage does not push this sink on the stack.</summary>
        Public Sub AsyncProcessResponse(ByVal sinkStack As IServerResponseChannelSinkStack, ByVal state As Object, ByVal msg As IMessage, ByVal headers As ITransportHeaders, ByVal stream As Stream) Implements IServerChannelSink.AsyncProcessResponse
            Throw New NotSupportedException()
        End Sub

        Public Function GetResponseStream(ByVal sinkStack As IServerResponseChannelSinkStack, ByVal state As Object, ByVal msg As IMessage, ByVal headers As ITransportHeaders) As Stream Implements IServerChannelSink.GetResponseStream
            ' Returning Nothing lets the caller create the response stream itself.
            Return Nothing
        End Function

        Public ReadOnly Property NextChannelSink As IServerChannelSink Implements IServerChannelSink.NextChannelSink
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
