' Asks whether to open or save a file. The file constructor shows the file's name and a type
' description read from the registry. The parameterless constructor hides both of those labels and
' moves the question label to y 30.
Imports Microsoft.Win32

Public Class OpenSavePrompt

    Sub New()
        InitializeComponent()
        Me.LabelControl1.Location = New Point(Me.LabelControl1.Location.X, 30)
        Me.cFileName.Visible = False
        Me.cFileType.Visible = False
    End Sub

    Sub New(ByVal pFile As String)
        InitializeComponent()
        Me.LabelControl1.Text = "Do you want to open or save selected file?"
        Me.cFileName.Text = "Name: " & pFile
        Me.cFileType.Text = "Type: " & FileType(pFile)
    End Sub


    ''' <summary>
    ''' Yields "Unknown" when the name has no dot or the extension has no registered class; "a.TXT"
    ''' looks up ".txt", then that class key's default value.
    ''' </summary>
    Private Function FileType(ByVal pFile As String) As String
        Dim FileString, Ext As String
        Dim FileClass As Object

        FileString = "Unknown"

        If pFile.LastIndexOf(".") < 0 Then
            Return FileString
        End If

        ' Get files extension
        Ext=pFile.Substring(pFile.LastIndexOf(".")).ToLower

        ' Look up the file class registered for the extension
        FileClass = Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\" & Ext & "","",Nothing)

        ' If the FileClass<> nothing then write to FileString
        If Not Nothing Is FileClass Then
            ' GetValue returns Nothing if the class key is missing, so If() falls back to
            ' "Unknown".
            FileString = If(Microsoft.Win32.Registry.GetValue("HKEY_CLASSES_ROOT\" & FileClass & "","","Unknown"), "Unknown")
        End If

        Return FileString
    End Function

End Class
