' Replaces the hints of eight data navigator buttons with fixed English texts and hands every
' other editor string id to the DevExpress base localizer. The Imports line lets the cases name
' StringId without its namespace.
Imports DevExpress.XtraEditors.Controls

Namespace Localization.DevEx.XtraEditors
Public Class VelrevanLocalizer
    Inherits DevExpress.XtraEditors.Controls.Localizer

    Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraEditors.Controls.StringId) As String
        Select Case id
            Case StringId.NavigatorFirstButtonHint : Return "Go to First Record"
            Case StringId.NavigatorPreviousButtonHint : Return "Go to Previous Record"
            Case StringId.NavigatorNextButtonHint : Return "Go to Next Record"
            Case StringId.NavigatorLastButtonHint : Return "Go to Last Record"
            Case StringId.NavigatorAppendButtonHint : Return "New Record"
            Case StringId.NavigatorRemoveButtonHint : Return "Delete Record"
            Case StringId.NavigatorEndEditButtonHint : Return "Save Record"
            Case StringId.NavigatorCancelEditButtonHint : Return "Cancel"
            ' Falling back to the base keeps the DevExpress text for each unlisted id, so those
            ' ids never get an empty string.
            Case Else : Return MyBase.GetLocalizedString(id)
        End Select
    End Function
End Class
End Namespace
