Imports Braletix.Com.FileTransfer

''' <summary>
''' Mouse event args for a double click which can be marked as handled
''' </summary>
Public Class DoubleClickEventArgs
    Inherits System.Windows.Forms.MouseEventArgs

    ''' <summary>
    ''' A handler sets this flag; the class itself only stores it.
    ''' </summary>
    Private gHandled As Boolean

    Public Property Handled() As Boolean
        Get
            Return gHandled
        End Get
        Set(ByVal value As Boolean)
            gHandled = value
        End Set
    End Property

    ''' <summary>
    ''' All values pass to MouseEventArgs unchanged.
    ''' </summary>
    Public Sub New(ByVal button As System.Windows.Forms.MouseButtons, ByVal clicks As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal delta As Integer)
        MyBase.New(button, clicks, X, Y, delta)
    End Sub
End Class

''' <summary>
''' Event Args for the ProcessFinished event
''' </summary>
Public Class ProcessFinishedEventArgs
    Inherits System.EventArgs

    ''' <summary>Represents the State of the File Upload.</summary>
    ''' <remarks>Successful: The Files were uploaded successfuly.
    '''          Canceled: The File Upload process was interrupted.</remarks>
    Public Enum Status
        ''' <summary>
        ''' Cancelled is 0, so an unassigned Status reads as Cancelled.
        ''' </summary>
        Successul = 1
        Cancelled = 0
    End Enum

    Private gStatus As Status
    Private gFiles As FileTransferFiles

    ''' <summary>Represents the State of the File Upload.</summary>
    Public ReadOnly Property State() As Status
        Get
            Return gStatus
        End Get
    End Property

    ''' <summary>Array of Files which were uploaded serverside.</summary>
    Public ReadOnly Property Files() As FileTransferFiles
        Get
            Return gFiles
        End Get
    End Property

    ''' <summary>
    ''' Neither argument is checked; Files returns exactly what was passed, including Nothing.
    ''' </summary>
    Public Sub New(ByVal pState As Status, ByVal pFiles As FileTransferFiles)
        gStatus = pState
        gFiles = pFiles
    End Sub
End Class

''' <summary>Args used with the event UploadNewFile</summary>
Public Class UploadNewFileEventArgs
    Inherits System.EventArgs

    Public Property Path As String
    ''' <summary>
    ''' Nothing until a handler assigns a list.
    ''' </summary>
    Public Property UpdatedFields As IList(Of KeyValuePair(Of String, Object))
    Public Property Stream As System.IO.Stream
    ''' <summary>
    ''' Defaults to False, so the upload is not cancelled unless a handler sets it.
    ''' </summary>
    Public Property Cancel As Boolean
End Class
