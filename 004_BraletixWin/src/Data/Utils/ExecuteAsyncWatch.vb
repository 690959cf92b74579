Namespace Data.Utils

    ''' <summary>
    ''' Runs a stored procedure and hands the resulting DataSet to the callback given at
    ''' construction.
    ''' </summary>
    Public Class ExecuteAsyncWatch

        Public Delegate Sub ExecuteAsync_Completed(ByVal DataSet As System.Data.DataSet)


        ' Client completed event handler.
        Private ClientCompletedHandler As ExecuteAsync_Completed

        ' Constructor accepts a client event handler method.
        Public Sub New(ByVal ExecuteAsync_CompletedHandler As ExecuteAsync_Completed)
            ' If Nothing is passed, no handler is stored and DoWork throws when it invokes it.
            If Not ExecuteAsync_CompletedHandler Is Nothing Then
                Me.ClientCompletedHandler = ExecuteAsync_CompletedHandler
            End If
        End Sub

        ' Runs the procedure and passes the result to the client handler.
        Friend Sub DoWork(ByVal Parameters() As String)
            Dim pDB As New afCurrentDB()
            Dim pDataSet As System.Data.DataSet
            ' Parameters must hold at least two entries, since indexes 0 and 1 are read.
            pDataSet = pDB.ExecuteProcedure(Parameters(0), Parameters(1))
            ClientCompletedHandler.Invoke(pDataSet)
        End Sub
    End Class
End Namespace
