Imports System
Imports System.IO
Imports System.Web

Namespace Internal
Public Class SharedSession

    Public Sub New()
    End Sub

    Private Shared ReadOnly Property SessionStateFile() As String
        Get
            ' The file name is the current session ID inside the temp folder, so this needs an
            ' HttpContext with session state, and each session gets one file.
            Return Path.GetTempPath & "\" & HttpContext.Current.Session.SessionID
        End Get
    End Property

    ''' <summary>
    ''' Throws if SetValue was never called for this session, because the file does not exist.
    ''' </summary>
    Public Shared Function GetValue() As String
        Dim oStreamReader As New StreamReader(SessionStateFile)
        Dim sSessionData As String
        sSessionData = oStreamReader.ReadToEnd
        ' Strips the one newline that WriteLine in SetValue appends, so a value read back equals
        ' the value written.
        If sSessionData.EndsWith(Environment.NewLine) Then
            sSessionData = sSessionData.Substring(0, sSessionData.Length - Environment.NewLine.Length)
        End If
        oStreamReader.Close()
        Return sSessionData
    End Function

    Public Shared Sub SetValue(pValue As String)
        ' False means overwrite, so the file always holds only the latest value.
        Dim oStreamWriter As New StreamWriter(SessionStateFile, False)
        oStreamWriter.WriteLine(pValue)
        oStreamWriter.Close()
    End Sub

    Public Shared Function GetLastWriteTime() As DateTime
        Try
            Return File.GetLastWriteTime(SessionStateFile)
        Catch ex As Exception
            ' Any exception while building the path or reading the time, such as no current
            ' session, is reported as DateTime.MinValue.
            Return DateTime.MinValue
        End Try
    End Function

End Class
End Namespace
