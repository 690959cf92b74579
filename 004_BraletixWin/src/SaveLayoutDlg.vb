' Saves a pivot layout under a name the user types. The caller passes project and pivot names to
' the constructor and sets the current layout bytes and name through properties. On OK, the stored
' procedure sstp_WinClient_PivotLayoutSave runs with the old and new names. If it succeeds, the
' dialog closes with DialogResult.OK and LayoutName holds the new name.
#Region "Imports"

Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports Braletix.Win.Utils
Imports DevExpress.Utils

Imports Braletix.Common.Data

#End Region

Public Class SaveLayoutDlg

#Region "private member"

    Private gProjectName As String
    Private gPivotName As String
    Private gLayoutName As String
    ''' <summary>
    ''' Sent unchanged as the Layout parameter when OK is clicked.
    ''' </summary>
    Private gLayout() As Byte

#End Region

#Region "constructor"

    ''' <summary>
    ''' LayoutName and PivotLayout are not set here, so the caller must assign them before OK or
    ''' they are sent as Nothing.
    ''' </summary>
    Public Sub New( _
                    ByVal pProjectName As String, _
                    ByVal pPivotName As String _
                  )
        gProjectName = pProjectName
        gPivotName = pPivotName

        InitializeComponent()

    End Sub

#End Region

#Region "public properties"

    Public Property ProjectName() As String
        Get
            Return gProjectName
        End Get
        Set(ByVal Value As String)
            gProjectName = Value
        End Set
    End Property

    Public Property PivotName() As String
        Get
            Return gPivotName
        End Get
        Set(ByVal Value As String)
            gPivotName = Value
        End Set
    End Property

    Public Property LayoutName() As String
        Get
            Return gLayoutName
        End Get
        Set(ByVal Value As String)
            gLayoutName = Value
        End Set
    End Property


    Public Property PivotLayout() As Byte()
        Get
            Return gLayout
        End Get
        Set(ByVal Value() As Byte)
            gLayout = Value
        End Set
    End Property

#End Region

#Region "public methods"


#End Region

#Region "private methods"


    Private Sub cButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonOk.Click
        Try
            Dim lProc As New afProcedureCall("sstp_WinClient_PivotLayoutSave")
            lProc.Parameters.Add("ProjectName", ProjectName)
            lProc.Parameters.Add("PivotName", PivotName)
            ' The name the layout had before saving goes as LayoutName, beside the entered
            ' NewLayoutName.
            lProc.Parameters.Add("LayoutName", LayoutName)
            lProc.Parameters.Add("NewLayoutName", cLayoutName.EditValue)
            lProc.Parameters.Add("Layout", PivotLayout)
            lProc.Timeout = 1200
            lProc.UseTransaction = False

            afAccessLayer.ExecProcedure(lProc)

            ' Updated only after the procedure returns, so a failed save leaves the previous name
            ' in place.
            LayoutName = CStr(cLayoutName.EditValue)

        Catch ex As System.Exception
            CR3.HandleException(ex)
            ' Returning here skips setting DialogResult, so the dialog stays open for another try
            ' or Cancel.
            Return
        End Try

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


#End Region


End Class
