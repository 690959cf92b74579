' A pop-up suggestion list for a mail address editor. The host sets pFilter as the user types,
' which only flags a change; on each timer tick a background worker starts, but only when no
' search is running and the filter has changed. The worker queries contacts matching the filter,
' and its completion handler loads the rows through pDataTable (which rebuilds the list) and shows
' or hides the window. Double-clicking an entry writes it into the target editor named by
' pSourceControlName. gChanged and gWorker_Finished are shared by the timer and the worker, so at
' most one search runs at a time and keystrokes typed during a search are folded into one later
' search.
Namespace Common.Mail
<System.ComponentModel.ToolboxItem(False)> _
Public Class Validate_Window

    Private gDataTable As DataTable = Nothing
    Private gFilter As String = Nothing
    Private gChanged = False
    Private gWorker_Finished = True
    ''' <summary>
    ''' Name of the editor that receives the chosen entry, "cTo" by default; "cBcc" is found under a
    ''' further nested panel.
    ''' </summary>
    Private gControl_Name As String = "cTo"
    Private gChoisen As Boolean = False
    Private gOwner As Control = Nothing


    Public Property pOwner() As Windows.Forms.Control
        Get
            Return gOwner
        End Get
        Set(ByVal Value As Windows.Forms.Control)
            gOwner = Value
        End Set
    End Property

    Public Property pChoisen() As Boolean
        Get
            Return gChoisen
        End Get
        Set(ByVal value As Boolean)
            gChoisen = value
            If value = False Then
                ' Clearing the chosen flag also clears the list selection.
                cList.SelectedIndex = -1
            End If
        End Set
    End Property

    Public WriteOnly Property pDataTable() As DataTable

        Set(ByVal Value As DataTable)
            gDataTable = Value
            ' Assigning a table rebuilds the list at once.
            Research()
        End Set
    End Property

    Public WriteOnly Property pFilter() As String
        Set(ByVal Value As String)
            gFilter = Value
            ' Only marks the filter as changed; the query runs on a later timer tick.
            gChanged = True
        End Set
    End Property

    Public WriteOnly Property pSourceControlName() As String
        Set(ByVal Value As String)
            gControl_Name = Value
        End Set
    End Property

    Private Sub cClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cClose.Click
        Me.Parent.Controls.Remove(Me)
    End Sub

    Public Sub Research()
        Me.pChoisen = False
        Me.cList.Items.Clear()
        If gDataTable IsNot Nothing Then
            For Each vRow In gDataTable.Rows
                ' Each entry has the form "Last, First" <email>, which FormatForSplit later keeps
                ' intact because the comma is inside quotes.
                cList.Items.Add("""" & vRow("LastName").ToString & ", " & vRow("firstname").ToString & """ <" & vRow("emailaddress").ToString & ">")
            Next
        End If
        cList.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Semicolons become commas first, then each comma outside double quotes becomes a semicolon,
    ''' so `"Lee, Kim" &lt;x&gt;, y` becomes `"Lee, Kim" &lt;x&gt;; y` and splits into two
    ''' addresses.
    ''' </summary>
    Private Function FormatForSplit(ByRef vEnteredText As String) As String
        vEnteredText = vEnteredText.Replace(";", ",")
        Dim vIsInsideQuotes As Boolean = False
        For i As Integer = 0 To vEnteredText.Length - 1
            Dim vChar As String = vEnteredText.Substring(i, 1)
            If vChar = Chr(34) Then
                ' Character is a quote, so toggle the quotes flag.
                vIsInsideQuotes = Not vIsInsideQuotes
            ElseIf vChar = "," Then
                ' The character is a comma.  This might be a separator...
                If vIsInsideQuotes = False Then
                    ' The comma is NOT inside quotes, so it is a separator...
                    Mid(vEnteredText, i + 1) = ";"
                End If
            End If
        Next
        Return vEnteredText
    End Function

    Private Sub cList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cList.DoubleClick
        Dim vTargetText As DevExpress.XtraEditors.TextEdit = Nothing
        Try
            ' A failed lookup is ignored and leaves the target as Nothing.
            vTargetText = Me.ParentForm.Controls("cTopPanel").Controls("cAddressPanel").Controls(gControl_Name)
        Catch ex As Exception

        End Try

        If gControl_Name = "cBcc" Then
            vTargetText = Me.Parent.Controls("cTopPanel").Controls("cAddressPanel").Controls("cFromBccPanel").Controls(gControl_Name)
        End If

        Try
            Dim vArray() As String = FormatForSplit(vTargetText.Text).Split(";")
            ' Only the last segment, the one being typed, is replaced: "a;b;ki" becomes "a;b;"
            ' plus the selected entry, and a single segment is replaced entirely.
            If vArray.Length > 1 Then
                Dim vStr As String = ""
                vArray(vArray.Length - 1) = cList.Text
                For Each vValue In vArray
                    If vStr = "" Then
                        vStr = vValue
                    Else
                        vStr = vStr & ";" & vValue
                    End If
                Next
                vTargetText.Text = vStr.Replace(Chr(13), "")
            Else
                vTargetText.Text = cList.Text.Replace(Chr(13), "")
            End If
        Catch ex As Exception

        Finally
            ' Runs in every case, returning focus to the editor with the caret after the last
            ' character.
            vTargetText.Focus()
            vTargetText.Select(vTargetText.Text.Length, 0)
        End Try

    End Sub

    Private Sub cFilter_Rezult_Worker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles cFilter_Rezult_Worker.DoWork
        Dim RecordSource As New Braletix.Common.Data.afRecordSource("sviw_Mail_MessageCR3_Contacts")
        RecordSource.SelectColumns.Add("emailaddress")
        RecordSource.SelectColumns.Add("FirstName")
        RecordSource.SelectColumns.Add("LastName")
        ' A row must have a non-empty address, and each space-separated word adds an AND clause
        ' matched against any of the three columns, so "kim lee" requires both words.
        Dim vFilter As String = "(emailaddress is not null and emailaddress <> '')"
        For Each vPart In gFilter.Split(" ")
            ' Doubling single quotes keeps each word inside its SQL string literal.
            Dim vSafePart As String = vPart.Replace("'", "''")
            If vFilter = "" Then
                vFilter = "( emailaddress like '%" & vSafePart & "%' or firstname like '%" & vSafePart & "%' or lastname like '%" & vSafePart & "%') "
            Else
                vFilter &= " and (emailaddress like '%" & vSafePart & "%' or firstname like '%" & vSafePart & "%' or lastname like '%" & vSafePart & "%')"
            End If
        Next
        RecordSource.OrderByColumns.Add("Internal", Braletix.Common.Data.Utils.eDescAsc.Desc)
        ' Newest rows by Internal come first, capped at ten.
        RecordSource.MaxRecords = 10
        RecordSource.WhereClause = vFilter

        Dim vDataTable As DataTable = Nothing
        Try
            vDataTable = Braletix.Common.Data.afAccessLayer.GetData(RecordSource)
            e.Result = vDataTable
        Catch ex As Exception
            ' A failed query yields an empty table, so completion hides the window.
            e.Result = New DataTable
        End Try
    End Sub

    Private Sub cFilter_Rezult_Worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles cFilter_Rezult_Worker.RunWorkerCompleted
        Dim vDataTable As DataTable = e.Result

        ' The list is shown only with at least one row and a filter longer than two characters, so
        ' "ab" hides it even when rows match.
        If vDataTable.Rows.Count > 0 And vDataTable.Rows.Count < 100 And gFilter.Length > 2 Then
            pDataTable = vDataTable
            Me.Visible = True
        Else
            Me.Visible = False
        End If

        ' Lets the next timer tick start a search if the filter changed meanwhile.
        gWorker_Finished = True
    End Sub

    Private Sub cKey_Press_Wacher_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cKey_Press_Wacher.Tick
        ' Both flags are cleared before the worker starts, so typing during the search sets
        ' gChanged again and queues exactly one follow-up search.
        If gWorker_Finished And gChanged Then
            gWorker_Finished = False
            gChanged = False
            cFilter_Rezult_Worker.RunWorkerAsync()
        End If
    End Sub

    Private Sub Validate_Window_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.cClose.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Close)
        Me.TabStop = False
    End Sub

    Private Sub cClose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cClose.Enter
        ' Moving focus onto the close button keeps the window visible.
        Me.Visible = True

    End Sub
End Class
End Namespace
