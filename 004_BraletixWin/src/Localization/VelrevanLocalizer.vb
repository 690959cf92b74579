' Maps each VelrevanString id to a fixed English text for the application's own forms, grids,
' dialogs and mail screens, and keeps one shared instance that callers reach through Active.
' Active builds a default VelrevanLocalizer on first read, and its setter can swap in another
' instance, such as a subclass that overrides GetLocalizedString for another language. Unlike the
' DevExpress localizers in Localization.DevEx, this class has no base class to fall back to, so an
' id without a case yields an empty string. Some texts carry {0} or {1} placeholders or leading
' and trailing spaces, so they read correctly only once other text is filled in or joined to them.
Namespace Localization
''' <summary>
''' Summary description for VelrevanLocalizer.
''' </summary>
Public Class VelrevanLocalizer
    ''' <summary>
    ''' Shared backing field for Active, one per application domain, holding Nothing until Active is
    ''' first read or assigned.
    ''' </summary>
    Private Shared gActive As VelrevanLocalizer
    ''' <summary>
    ''' Read lazily: the first Get creates the default English localizer, and later Gets return that
    ''' same object until Set replaces it. Assigning a subclass instance here changes the texts for
    ''' every later caller of Active.GetLocalizedString.
    ''' </summary>
    Public Shared Property Active() As VelrevanLocalizer
        Get
            ' This check also covers Active being set to Nothing: the next read builds a fresh
            ' default instance, so the getter never returns Nothing.
            If gActive Is Nothing Then
                gActive = New VelrevanLocalizer()
            End If
            Return gActive
        End Get
        Set(ByVal Value As VelrevanLocalizer)
            ' Stores the value without checks. An instance assigned here is what every later Get
            ' returns, while assigning Nothing only resets Active to the lazy default.
            gActive = Value
        End Set
    End Property
    ''' <summary>
    ''' Overridable, so a subclass can return other texts and call MyBase.GetLocalizedString for the
    ''' ids it does not translate. Each id maps to one literal, so this implementation gives the
    ''' same result for a given id on every call.
    ''' </summary>
    Public Overridable Function GetLocalizedString(ByVal id As VelrevanString) As String
        ' Each Case returns at once, so there is no fall-through and the order of the cases does
        ' not change any result.
        Select Case id

            'Buttons and captions
            Case VelrevanString.af_OK : Return "OK"
            ' This is the same text as the cancel hint in
            ' Localization.DevEx.XtraEditors.VelrevanLocalizer, but the two are separate literals
            ' and must be changed separately.
            Case VelrevanString.af_Cancel : Return "Cancel"
            Case VelrevanString.af_Confirm : Return "Confirm"
            Case VelrevanString.af_ConfirmDelete : Return "Are you sure you want to delete the selected rows?"
            Case VelrevanString.af_Ascending : Return "Ascending"
            Case VelrevanString.af_Decending : Return "Descending"
            Case VelrevanString.af_Save : Return "Save"
            Case VelrevanString.af_SaveAs : Return "Save As"
            Case VelrevanString.af_Advanced : Return "Advanced"
            Case VelrevanString.af_Delete : Return "Delete"
            Case VelrevanString.af_Rename : Return "Rename"
            Case VelrevanString.af_Failed : Return "Failed"
            Case VelrevanString.af_Close : Return "Close"

                 'afForm
            Case VelrevanString.afForm_SaveCurrentRecord : Return "{0}" & vbCrLf & _
                                                 vbCrLf & "Do you want to cancel your changes?"
            ' The afForm_SaveCurrentRecord text just above is a format string: {0} fills the first
            ' line, and the two vbCrLf leave an empty line before the question. With {0} = "Name
            ' is required." the message reads that sentence, then a blank line, then "Do you want
            ' to cancel your changes?".
            Case VelrevanString.afForm_SaveCurrentRecordTitle : Return "Cancel changes?"
            ' Both CancelChangesCurrentRecord texts end with a space, so joining part 1 and part 2
            ' gives "Automatic save failed. All data changes lost. Please use save buttons to
            ' avoid this behaviour. " with the sentences correctly spaced.
            Case VelrevanString.afForm_CancelChangesCurrentRecord1 : Return "Automatic save failed. All data changes lost. "
            Case VelrevanString.afForm_CancelChangesCurrentRecord2 : Return "Please use save buttons to avoid this behaviour. "

                 'afDataNavigator
            Case VelrevanString.afDataNavigator_SearchText : Return "Search"
            Case VelrevanString.afDataNavigator_FiltersText : Return "Filters"
            Case VelrevanString.afDataNavigator_ButtonMaximumRecord : Return "Set the Maximum Record Count"
            Case VelrevanString.afDataNavigator_ButtonEditFilter : Return "Edit Filter"
            Case VelrevanString.afDataNavigator_ButtonSortOrder : Return "Set Sort Order"
            Case VelrevanString.afDataNavigator_ButtonReloadData : Return "Reload Data"
            Case VelrevanString.afDataNavigator_SetSortOrder_SortBy : Return "Sort by"
            Case VelrevanString.afDataNavigator_SetSortOrder_ThenBy : Return "Then by"
            Case VelrevanString.afDataNavigator_SetSortOrder_Title : Return "Sorting"
            Case VelrevanString.afDataNavigator_SetMaxRecords_Title : Return "Set Max Records"
            ' The & pieces are constants joined into one string. Environment.NewLine ends the
            ' first line after "of records", so the label shows the instruction on two lines, and
            ' the second line ends with a space.
            Case VelrevanString.afDataNavigator_SetMaxRecords_Text : Return "User the slider or enter the maximum number " & _
                                                        " of records" & System.Environment.NewLine & "you would like to have displayed. "
            Case VelrevanString.afDataNavigator_SetMaxRecords_Suggestlink : Return "Click here to determine the best connection speed"
            ' Ends with ": ", so a count appended directly reads, for example, "Maximum Record
            ' Count: 500".
            Case VelrevanString.afDataNavigator_SetMaxRecords_MaxRecordCount : Return "Maximum Record Count: "
            Case VelrevanString.afDataNavigator_SetMaxRecords_SetAsDefault : Return "Set as Default"
            Case VelrevanString.afDataNavigator_SetMaxRecords_NoLimitText : Return "(no Limit)"
            Case VelrevanString.afDataNavigator_EditFilter_Title : Return "Edit Filter"
            Case VelrevanString.afDataNavigator_SetDefaultFilterTitle : Return "Set Default Filter"
            ' Confirm1 ends with a space and Confirm2 starts with one, so a filter name can go
            ' between them: "Would you like to set " & "Open orders" & " as default filter?" gives
            ' "Would you like to set Open orders as default filter?".
            Case VelrevanString.afDataNavigator_SetDefaultFilterConfirm1 : Return "Would you like to set "
            Case VelrevanString.afDataNavigator_SetDefaultFilterConfirm2 : Return " as default filter?"
            Case VelrevanString.afDataNavigator_DisabledDelete : Return "Delete has been disabled for the main datasource."
            Case VelrevanString.afDataNavigator_DisabledDeleteTitle : Return "Delete has been disabled."

            Case VelrevanString.afFilterBuilder_FilterInfo : Return "Filter Information"
            ' Same text as af_Mail_SavedFilters further down; editing the text for one id leaves
            ' the other unchanged.
            Case VelrevanString.afFilterBuilder_SavedFilters : Return "Saved Filters:"
            Case VelrevanString.afFilterBuilder_Sharing : Return "Sharing..."
            Case VelrevanString.afFilterBuilder_FilterBuilderTab : Return "Filter Builder"
            Case VelrevanString.afFilterBuilder_SaveDialogTitle : Return "Save Filter"
            Case VelrevanString.afFilterBuilder_SaveDialogEnterFilterName : Return "Please enter name of filter"
            ' {0} takes the filter name inside single quotes; with "Open orders" the question
            ' reads "Are you sure you want to replace the filter 'Open orders'".
            Case VelrevanString.afFilterBuilder_SaveDialogReplaceFilterText : Return "Are you sure you want to replace the filter '{0}'"
            ' Here {0} is the filter name shown without quotes, unlike in the replace question
            ' above.
            Case VelrevanString.afFilterBuilder_SaveDialogAlreadyExistsText : Return "A filter named {0} already exists for this data source. Please enter another name."
            Case VelrevanString.afFilterBuilder_FilterRenameFailed : Return "Filter rename failed"
            Case VelrevanString.afFilterBuilder_ConfirmDeleteFilter : Return "Are you sure you want to delete this filter?"
            Case VelrevanString.afFilterBuilder_ConfirmDeleteTitle : Return "Confirm Delete"
            Case VelrevanString.afFilterBuilder_BlankFilterCriteria : Return "Filter is empty. Please add criteria to the filter before saving"
            Case VelrevanString.afFilterBuilder_OptionalHeaderText : Return "Optional header text (on top of each page):"
            Case VelrevanString.afFilterBuilder_OptionalComment : Return "Optional comment (at the end of the report):"

            Case VelrevanString.afFileHandler_ConfirmDeleteMessage : Return "Do you really want to delete selected files?"
            Case VelrevanString.afFileHandler_UploadIsDisabled : Return "Upload is disabled"
            Case VelrevanString.afFileHandler_UploadButtonHint : Return "Upload"
            Case VelrevanString.afFileHandler_DownloadAndOpenButtonHint : Return "Download and open"
            Case VelrevanString.afFileHandler_DownloadAndSaveButtonHint : Return "Download and save"
            ' One of four ids that return "Delete", together with af_Delete,
            ' afGrid_PopUpMenu_Delete and af_Mail_Delete. Each keeps its own literal, so changing
            ' one leaves the others as they are.
            Case VelrevanString.afFileHandler_DeleteButtonHint : Return "Delete"

            Case VelrevanString.afFileTransferDialog_NoFilesSelected : Return "No files selected"
            ' The trailing space keeps an appended name apart, for example "Filename: report.pdf".
            Case VelrevanString.afFileTransferDialog_FileNamePrefix : Return "Filename: "
            Case VelrevanString.afFileTransferDialog_Downloading : Return "Downloading"
            Case VelrevanString.afFileTransferDialog_Uploading : Return "Uploading"
            ' Two placeholders: formatting with the arguments 2 and 5 gives "Downloading file 2 of
            ' 5". The uploading text below takes the same two arguments in the same order.
            Case VelrevanString.afFileTransferDialog_DownloadingFileOf : Return "Downloading file {0} of {1}"
            Case VelrevanString.afFileTransferDialog_UploadingFileOf : Return "Uploading file {0} of {1}"
            Case VelrevanString.afFileTransferDialog_FileNotFound : Return "File not found"

            Case VelrevanString.afExceptionHandler_UnexpectedErrorOccured : Return "An unexpected error occured."
            Case VelrevanString.afExceptionHandler_ApplicationError : Return "Application Error"
            Case VelrevanString.afExceptionHandler_FatalError : Return "Fatal Error"
            Case VelrevanString.afExceptionHandler_UnableToWriteToErrorLog : Return "Could not write to error log. Please contact support with the following information:"

            Case VelrevanString.afDataObject_LoadingData : Return "Loading data..."

            Case VelrevanString.afStatusBar_Ready : Return "Ready"
            Case VelrevanString.afStatusBar_Loading : Return "Loading"

            Case VelrevanString.afGrid_PopUpMenu_FilterBySelection : Return "Filter By Selection"
            Case VelrevanString.afGrid_PopUpMenu_FilterExcludingSelection : Return "Filter Excluding Selection"
            Case VelrevanString.afGrid_PopUpMenu_FilterFor : Return "Filter:"
            Case VelrevanString.afGrid_PopUpMenu_RemoveFilter : Return "Remove Filter"
            Case VelrevanString.afGrid_PopUpMenu_SortAscending : Return "Sort Ascending"
            Case VelrevanString.afGrid_PopUpMenu_SortDescending : Return "Sort Descending"
            Case VelrevanString.afGrid_PopUpMenu_Copy : Return "Copy"
            Case VelrevanString.afGrid_PopUpMenu_Delete : Return "Delete"
            Case VelrevanString.afGrid_PopUpMenu_Paste : Return "Paste"
            Case VelrevanString.afGrid_PopUpMenu_PasteAppend : Return "Paste Append"
            Case VelrevanString.afGrid_PopUpMenu_EnableBlockSelection : Return "Enable Block Selection"
            Case VelrevanString.afGrid_PopUpMenu_EnableRowSelection : Return "Enable Row Selection"
            Case VelrevanString.afGrid_PopUpMenu_FindAndReplace : Return "Find and Replace"
            Case VelrevanString.afGrid_PopUpMenu_CheckSpelling : Return "Check Cell's Spelling"
            Case VelrevanString.afGrid_ColumnMenu_PrintPreview : Return "Print Preview"
            Case VelrevanString.afGrid_ColumnMenu_RestoreLayout : Return "Restore Layout"
            Case VelrevanString.afGrid_ColumnMenu_PreviewError : Return "An error occured previewing the grid"
            Case VelrevanString.afGrid_ColumnMenu_SelectColumn : Return "Select Column"
            Case VelrevanString.afGrid_ColumnMenu_FreezeColumnLeft : Return "Freeze Column Left"
            Case VelrevanString.afGrid_ColumnMenu_FreezeColumnRight : Return "Freeze Column Right"
            Case VelrevanString.afGrid_ColumnMenu_UnFreezeColumn : Return "Un-Freeze Column"
            Case VelrevanString.afGrid_PasteInvalidShapeMessage : Return "The copy area and the paste area are not the same size and shape."
            Case VelrevanString.afGrid_PasteError : Return "The following error occurred while pasting values to grid"
            Case VelrevanString.afGrid_Export : Return "Export"
            Case VelrevanString.afGrid_ExportHTML : Return "HTML File"
            Case VelrevanString.afGrid_ExportMHT : Return "MHT File"
            Case VelrevanString.afGrid_ExportPDF : Return "PDF File"
            Case VelrevanString.afGrid_ExportTXT : Return "Text File"
            Case VelrevanString.afGrid_Info : Return "Record Information"
            ' Placed after afGrid_Info rather than with the other export cases; because each Case
            ' returns directly, this position has no effect.
            Case VelrevanString.afGrid_ExportXLS : Return "Excel File"

            ' The {0} in this text and the next one receives a name; for example, "OrderForm"
            ' gives "Object 'OrderForm' or its assembly not found!".
            Case VelrevanString.afAssemblyEngine_ObjectNotFound : Return "Object '{0}' or its assembly not found!"
            Case VelrevanString.afAssemblyEngine_SubClassOfFormError : Return "Expected {0} to be a subclass of form"

            Case VelrevanString.afChangeDomain_Title : Return "Change Domain"
            Case VelrevanString.afChangeDomain_DomainColumnCaption : Return "Domain"
            Case VelrevanString.afChangeDomain_DomainNameColumnCaption : Return "Domain Name"
            Case VelrevanString.afChangeDomain_CloseAllDomainDepentantForms : Return "Close all domain dependent forms"
            Case VelrevanString.afChangeDomain_KeepFormsOpenAndReload : Return "Keep forms open and reload data for new domain"
            Case VelrevanString.afChangeDomain_KeepFormsOpenWithoutReload : Return "Keep forms open without reloading data"
            Case VelrevanString.afChangeDomain_NoDomainSelected : Return "No domain has been selected"

            ' These are only captions and error texts; this method does no password checking
            ' itself.
            Case VelrevanString.afChangePassword_Title : Return "Change Password"
            Case VelrevanString.afChangePassword_OldPassword : Return "Old Password"
            Case VelrevanString.afChangePassword_NewPassword : Return "New Password"
            Case VelrevanString.afChangePassword_ConfirmPassword : Return "Confirm Password"
            Case VelrevanString.afChangePassword_IncorrectOldPassword : Return "Old Password is not correct"
            Case VelrevanString.afChangePassword_PasswordsDoesNotMatch : Return "New Password and Confirm Password do not match"

            'Mail
            Case VelrevanString.af_Mail_AllMyContactLists : Return "<<All my Contact Lists>>"
            Case VelrevanString.af_Mail_Bcc : Return "Bcc:"
            Case VelrevanString.af_Mail_Cc : Return "Cc:"
            Case VelrevanString.af_Mail_To : Return "To:"
            Case VelrevanString.af_Mail_PersonsTab : Return "Persons (CRM)"
            Case VelrevanString.af_Mail_SelectAll : Return "Select All"
            Case VelrevanString.af_Mail_FilterFor : Return "Filter For:"
            Case VelrevanString.af_Mail_SavedFilters : Return "Saved Filters:"
            Case VelrevanString.af_Mail_EditFilters : Return "Edit Filters"
            Case VelrevanString.af_Mail_LastName : Return "Last Name"
            Case VelrevanString.af_Mail_FirstName : Return "First Name"
            Case VelrevanString.af_Mail_EmailAddress : Return "EMail Address"
            Case VelrevanString.af_Mail_Contacts : Return "Contacts"
            Case VelrevanString.af_Mail_ApplyFilter : Return "Apply Filter"
            Case VelrevanString.af_Mail_PostCode : Return "Post Code"
            Case VelrevanString.af_Mail_City : Return "City"
            Case VelrevanString.af_Mail_PhoneMob : Return "Phone Mob."
            Case VelrevanString.af_Mail_TDContactLists : Return "TD Contact Lists"
            Case VelrevanString.af_Mail_MyContactLists : Return "My Contact Lists:"
            Case VelrevanString.af_Mail_TDFilter : Return "TeamDoc Filter:"
            Case VelrevanString.af_Mail_Groups : Return "Groups"
            Case VelrevanString.af_Mail_GroupID : Return "GroupID"
            Case VelrevanString.af_Mail_DistributionLists : Return "Distribution Lists"
            Case VelrevanString.af_Mail_DomainGroup : Return "Domain Group"
            Case VelrevanString.af_Mail_AddressBook : Return "AddressBook"
            Case VelrevanString.af_Mail_SelectContacts : Return "Select Contacts"
            Case VelrevanString.af_Mail_Company : Return "Company"
            Case VelrevanString.af_Mail_AddressPicker : Return "Address Picker"
            Case VelrevanString.af_Mail_SelectRecipient : Return "Select Recipient"
            Case VelrevanString.af_Mail_SenderEmail : Return "Sender Email:"
            Case VelrevanString.af_Mail_EditSignature : Return "Edit Signature"
            Case VelrevanString.af_Mail_Open : Return "Open"
            Case VelrevanString.af_Mail_SaveFileStr : Return "Do you want to open or save this file?"
            Case VelrevanString.af_Mail_Name : Return "Name:"
            Case VelrevanString.af_Mail_Type : Return "Type:"
            Case VelrevanString.af_Mail_FileDownload : Return "File Download"
            Case VelrevanString.af_Mail_Error : Return "Error"
            ' {0} receives the rejected address text, which then appears inside single quotes.
            Case VelrevanString.af_Mail_EmailInvalid : Return "Email address '{0}' is not valid."
            Case VelrevanString.af_Mail_Warning : Return "Warning"
            Case VelrevanString.af_Mail_AddRecepientsTo : Return "Please add recipient(s) in the To field"
            Case VelrevanString.af_Mail_SelectSenderAdr : Return "This user does not have a mailox created."
            Case VelrevanString.af_Mail_SaveToShared : Return "Do you want to save a copy to Shared Archive?"
            Case VelrevanString.af_Mail_DeleteConfirmation : Return "Delete Confirmation"
            Case VelrevanString.af_Mail_DeleteThisMessage : Return "Are you sure you want to delete this message?"
            Case VelrevanString.af_Mail_From : Return "From:"
            Case VelrevanString.af_Mail_ReadReceipt : Return "Read Receipt"
            Case VelrevanString.af_Mail_ToBtn : Return "To..."
            Case VelrevanString.af_Mail_AttachBtn : Return "Attach..."
            Case VelrevanString.af_Mail_Subject : Return "Subject:"
            Case VelrevanString.af_Mail_Send : Return "Send"
            Case VelrevanString.af_Mail_SaveAsDraft : Return "Save As Draft"
            Case VelrevanString.af_Mail_AttachFile : Return "Attach File"
            Case VelrevanString.af_Mail_Print : Return "Print"
            Case VelrevanString.af_Mail_InsertSignature : Return "Insert Signature"
            Case VelrevanString.af_Mail_Reply : Return "Reply"
            Case VelrevanString.af_Mail_ReplyAll : Return "Reply All"
            Case VelrevanString.af_Mail_Forward : Return "Forward"
            Case VelrevanString.af_Mail_Insert : Return "Insert"
            Case VelrevanString.af_Mail_File : Return "File"
            Case VelrevanString.af_Mail_Tools : Return "Tools"
            Case VelrevanString.af_Mail_Signature : Return "Signature"
            Case VelrevanString.af_Mail_ViewPerson : Return "View Person"
            Case VelrevanString.af_Mail_Message : Return "Message"
            Case VelrevanString.af_Mail_MessageSaved : Return "Message Saved"
            Case VelrevanString.af_Mail_MessageSavedToDrafts : Return "Message saved to Drafts folder"
            Case VelrevanString.af_Mail_MessageSaveTheMessage : Return "Save the message?"
            Case VelrevanString.af_Mail_Delete : Return "Delete"
            Case VelrevanString.af_Mail_PriorityHigh : Return "High priority"
            Case VelrevanString.af_Mail_PriorityNormal : Return "Normal priority"
            Case VelrevanString.af_Mail_PriorityLow : Return "Low priority"
            Case VelrevanString.af_Mail_ReplyTo : Return "Reply To:"

            ' Any VelrevanString member without a case above, including one added later, returns
            ' an empty string instead of raising an error. A control captioned from such an id
            ' shows blank text until a case is added here.
            Case Else : Return ""
        End Select

    End Function
End Class

End Namespace
