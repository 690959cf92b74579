Imports Braletix.Common.Data

Namespace Utils
    ''' <summary>
    ''' What CR3.HandleException hands errors to: it writes them to the activity log and shows them.
    ''' </summary>
    Public Class ExceptionHandler

        Public Sub HandleApplicationError(ByVal Exception As Exception, ByVal Source As String, ByVal WriteToLog As Boolean, ByVal ShowMessage As Boolean)
            If WriteToLog Then Log(Exception.Message, SourceOf(Exception, Source), Exception.ToString)
            If ShowMessage Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Exception.Message, Caption(Source), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

        ''' <summary>Logs and asks with the given buttons; returns the DialogResult.</summary>
        Public Function HandleApplicationError(ByVal Exception As Exception, ByVal Source As String, ByVal WriteToLog As Boolean, ByVal MessageBoxButtons As MessageBoxButtons) As Object
            If WriteToLog Then Log(Exception.Message, SourceOf(Exception, Source), Exception.ToString)
            Return DevExpress.XtraEditors.XtraMessageBox.Show(Exception.Message, Caption(Source), MessageBoxButtons, MessageBoxIcon.Error)
        End Function

        Public Sub HandleApplicationError(ByVal Message As String, ByVal Source As String, ByVal WriteToLog As Boolean, ByVal ShowMessage As Boolean)
            If WriteToLog Then Log(Message, Source, Nothing)
            If ShowMessage Then
                DevExpress.XtraEditors.XtraMessageBox.Show(Message, Caption(Source), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

        Private Shared Function SourceOf(ByVal Exception As Exception, ByVal Source As String) As String
            If Not String.IsNullOrEmpty(Source) Then Return Source
            Return Exception.Source
        End Function

        Private Shared Function Caption(ByVal Source As String) As String
            If String.IsNullOrEmpty(Source) Then Return My.Resources.G_Error
            Return My.Resources.G_Error & " - " & Source
        End Function

        ''' <summary>
        ''' Writes the error to the trace and to the activity log; a log that cannot be written
        ''' (no connection) is skipped.
        ''' </summary>
        Private Shared Sub Log(ByVal Message As String, ByVal Source As String, ByVal Details As String)
            Trace.WriteLine(String.Format("{0:s} {1}: {2}", DateTime.Now, Source, If(Details, Message)))
            Try
                afAccessLayer.LogActivity("Error", Source, Nothing, Nothing, Message, Details, 0)
            Catch ex As Exception
                Trace.WriteLine("Activity log not written: " & ex.Message)
            End Try
        End Sub
    End Class
End Namespace
