' Lets the user choose a maximum record count, either typed into cMaxRecords or picked on a
' six-step track bar, where a localized no-limit text stands for the NoLimit value. The caller
' sets MaxRecords before showing the dialog. Load turns it into a track bar step and the editor
' text, and the track bar's ValueChanged handler keeps the editor in step with the bar. OK parses
' the editor back into MaxRecords and, when cSetAsDefault is checked, stores it through
' UserSession. The suggest link times a stored procedure and moves both controls to a count picked
' from the elapsed seconds.
Imports Braletix.Common.Data

Imports Braletix.Common
Imports DevExpress.XtraEditors

Namespace Controls.Utils.afDataNavigator
Public Class SetMaxRecords

    Private gMaxRecords As Long
    ''' <summary>
    ''' Sentinel stored in MaxRecords for "no limit"; ConvertToTrackbarValue maps it, and anything
    ''' larger, to the top step 5.
    ''' </summary>
    Private Const NoLimit As Integer = 999999999

    Public Property MaxRecords() As Long
        Get
            Return gMaxRecords
        End Get
        Set(ByVal value As Long)
            gMaxRecords = value
        End Set
    End Property

#Region "Event Handlers"

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK

        'Save cMaxRecords value to MaxRecods Property
        If cMaxRecords.EditValue.ToString = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_NoLimitText) Then
            'value of No Limit translates to largest long value 999999999
            MaxRecords = NoLimit
            If cSetAsDefault.Checked Then
                WriteMaxRecordsDefaultToRegistry(MaxRecords)
            End If
        Else
            ' When the text is neither the no-limit text nor numeric, MaxRecords keeps the value
            ' the caller set, and that older value is what gets saved as the default.
            If IsNumeric(cMaxRecords.EditValue) Then
                MaxRecords = CLng(cMaxRecords.EditValue)
            End If
            If cSetAsDefault.Checked Then
                WriteMaxRecordsDefaultToRegistry(MaxRecords)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Exceptions from storing or saving the session are handed to CR3.HandleException instead of
    ''' escaping, so OK_Button_Click still reaches Close with a DialogResult of OK.
    ''' </summary>
    Private Sub WriteMaxRecordsDefaultToRegistry(ByVal pMaxRecords As Object)
        Try
            UserSession.Service.MaxRecords = pMaxRecords
            UserSession.SaveToRegistry()

        Catch ex As Exception
            CR3.HandleException(ex)
        End Try


    End Sub
#End Region

    Private Sub SetMaxRecords_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The track bar is set before the editor so that, if setting the bar raises ValueChanged,
        ' the rounded step value is then overwritten by the exact MaxRecords (for example 250
        ' shows as 250, not 1000).
        cTrackBar.Value = ConvertToTrackbarValue(MaxRecords)
        If MaxRecords = NoLimit Then
            cMaxRecords.EditValue = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_NoLimitText)
        Else
            cMaxRecords.EditValue = MaxRecords
        End If


        Me.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_Title)
        cMaxRecordsText.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_Text)
        cSuggestLink.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_Suggestlink)
        cMaxRecordCount.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_MaxRecordCount)
        cSetAsDefault.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_SetAsDefault)
        OK_Button.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_OK)
        Cancel_Button.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Cancel)
    End Sub

    Private Sub cTrackBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTrackBar.ValueChanged
        cMaxRecords.EditValue = ConvertFromTracbarValue(cTrackBar.Value)
        ' Step 5 yields NoLimit, which is replaced by the same localized text that Load and
        ' OK_Button_Click compare against.
        If cMaxRecords.EditValue = NoLimit Then
            cMaxRecords.EditValue = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.afDataNavigator_SetMaxRecords_NoLimitText)
        End If

    End Sub

    ''' <summary>
    ''' Buckets a count to the nearest step, e.g. 250 falls in 150 To 4999 and gives step 2;
    ''' 999999999 reaches Case Else and gives 5. Non-numeric input gives step 0.
    ''' </summary>
    Private Function ConvertToTrackbarValue(ByVal pValue As Object) As Integer
        If Not IsNumeric(pValue) Then Return 0
        Select Case pValue
            Case 0 To 49
                Return 0
            Case 50 To 149
                Return 1
            Case 150 To 4999
                Return 2
            Case 5000 To 49999
                Return 3
            Case 50000 To NoLimit - 1
                Return 4
            Case Else
                'no limit
                Return 5
        End Select
    End Function

    ''' <summary>
    ''' Inverse of ConvertToTrackbarValue: steps 0 to 4 give the powers of ten from 10 to 100000,
    ''' and step 5 gives NoLimit, so each of these values maps back to its own step.
    ''' </summary>
    Private Function ConvertFromTracbarValue(ByVal pValue As Integer) As Long
        Select Case pValue
            Case 0
                Return 10
            Case 1
                Return 100
            Case 2
                Return 1000
            Case 3
                Return 10000
            Case 4
                Return 100000
            Case 5
                Return NoLimit
        End Select
    End Function


    Private Sub HyperLinkEdit1_OpenLink(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.OpenLinkEventArgs) Handles cSuggestLink.OpenLink
        Dim ds As New DataSet
        Dim parameters As New List(Of KeyValuePair(Of String, Object))
        Dim kvp As New KeyValuePair(Of String, Object)("TestRecords", "1000")
        parameters.Add(kvp)
        Dim startTime As New DateTime
        Dim stopTime As New DateTime
        Dim suggestedMaxRecords As Long
        Dim duration As Long

        Cursor.Current = Cursors.WaitCursor
        ' The suggestion depends only on the wall-clock time taken by the procedure call between
        ' startTime and stopTime.
        startTime = DateTime.Now

        ds = afAccessLayer.ExecProcedure(New afProcedureCall("sstp_WinForms_MaxRecordsSpeedTest"))
        stopTime = DateTime.Now

        ' Whole seconds only, e.g. a 6-second run gives 1000 records and a 25-second run gives 10.
        duration = DateDiff(DateInterval.Second, startTime, stopTime)
        Select Case duration
            Case 0 To 4
                suggestedMaxRecords = 10000
            Case 5 To 8
                suggestedMaxRecords = 1000
            Case 9 To 20
                suggestedMaxRecords = 100
            Case Else
                suggestedMaxRecords = 10
        End Select

        Cursor.Current = Cursors.Default

        ' Every suggestion (10, 100, 1000 or 10000) equals a step value, so the bar lands exactly
        ' on it, e.g. 10000 becomes step 3; the editor is then set directly to the same number.
        cTrackBar.Value = ConvertToTrackbarValue(suggestedMaxRecords)
        cMaxRecords.EditValue = suggestedMaxRecords

    End Sub

End Class
End Namespace
