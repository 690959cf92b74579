Namespace Localization

  ''' <summary>
  ''' Members have no explicit values, so each takes its position from 0, and blank lines do not
  ''' count. Inserting a key shifts every later number, so add new keys at the end if the numbers
  ''' are stored anywhere.
  ''' </summary>
  Public Enum VelrevanString
   ''' <summary>
   ''' The enum has no As clause, so its underlying type is Integer, and the general keys take 0
   ''' through 12.
   ''' </summary>
   af_OK
   af_Cancel
   af_Confirm
   af_ConfirmDelete
   af_Ascending
   af_Decending
   af_Save
   af_SaveAs
   af_Advanced
   af_Delete
   af_Rename
   af_Failed
   af_Close

   ''' <summary>
   ''' afForm_SaveCurrentRecord is 13, following af_Close at 12.
   ''' </summary>
   afForm_SaveCurrentRecord
   ''' <summary>
   ''' This key and the next two take 14, 15 and 16, which closes the four afForm keys that start at
   ''' 13.
   ''' </summary>
   afForm_CancelChangesCurrentRecord1
   afForm_CancelChangesCurrentRecord2
   afForm_SaveCurrentRecordTitle
   ''' <summary>
   ''' afDataNavigator_SearchText is 17, and the navigator keys run on to
   ''' afDataNavigator_DisabledDeleteTitle at 45.
   ''' </summary>
   afDataNavigator_SearchText
   afDataNavigator_FiltersText
   afDataNavigator_ButtonAppend
   afDataNavigator_ButtonCancelEdit
   afDataNavigator_ButtonEndEdit
   afDataNavigator_ButtonFirst
   afDataNavigator_ButtonLast
   afDataNavigator_ButtonNext
   afDataNavigator_ButtonPrev
   afDataNavigator_ButtonRemove
   afDataNavigator_ButtonMaximumRecord
   afDataNavigator_ButtonEditFilter
   afDataNavigator_ButtonSortOrder
   afDataNavigator_ButtonReloadData
   afDataNavigator_SetSortOrder_SortBy
   afDataNavigator_SetSortOrder_ThenBy
   afDataNavigator_SetSortOrder_Title
   afDataNavigator_SetMaxRecords_Title
   afDataNavigator_SetMaxRecords_Text
   afDataNavigator_SetMaxRecords_Suggestlink
   afDataNavigator_SetMaxRecords_MaxRecordCount
   afDataNavigator_SetMaxRecords_SetAsDefault
   afDataNavigator_SetMaxRecords_NoLimitText
   afDataNavigator_SetDefaultFilterTitle
   afDataNavigator_SetDefaultFilterConfirm1
   afDataNavigator_SetDefaultFilterConfirm2
   afDataNavigator_EditFilter_Title
   afDataNavigator_DisabledDelete
   afDataNavigator_DisabledDeleteTitle

   ''' <summary>
   ''' afFilterBuilder_FilterInfo is 46, after 13 general keys, 4 afForm keys and 29 afDataNavigator
   ''' keys.
   ''' </summary>
   afFilterBuilder_FilterInfo
   ''' <summary>
   ''' The filter builder keys continue from 47 here to afFilterBuilder_OptionalComment at 59.
   ''' </summary>
   afFilterBuilder_SavedFilters
   afFilterBuilder_Sharing
   afFilterBuilder_FilterBuilderTab
   afFilterBuilder_SaveDialogTitle
   afFilterBuilder_SaveDialogEnterFilterName
   afFilterBuilder_SaveDialogReplaceFilterText
   afFilterBuilder_SaveDialogAlreadyExistsText
   afFilterBuilder_FilterRenameFailed
   afFilterBuilder_ConfirmDeleteFilter
   afFilterBuilder_ConfirmDeleteTitle
   afFilterBuilder_BlankFilterCriteria
   afFilterBuilder_OptionalHeaderText
   afFilterBuilder_OptionalComment

   ''' <summary>
   ''' The blank line above adds no number, so afFileHandler_ConfirmDeleteMessage is 60 and the six
   ''' file handler keys take 60 through 65.
   ''' </summary>
   afFileHandler_ConfirmDeleteMessage
   afFileHandler_UploadIsDisabled
   afFileHandler_UploadButtonHint
   afFileHandler_DownloadAndOpenButtonHint
   afFileHandler_DownloadAndSaveButtonHint
   afFileHandler_DeleteButtonHint

   ''' <summary>
   ''' The file transfer dialog keys take 66 through 72.
   ''' </summary>
   afFileTransferDialog_NoFilesSelected
   afFileTransferDialog_FileNamePrefix
   afFileTransferDialog_Downloading
   afFileTransferDialog_Uploading
   afFileTransferDialog_DownloadingFileOf
   afFileTransferDialog_UploadingFileOf
   afFileTransferDialog_FileNotFound

   ''' <summary>
   ''' The exception handler keys take 73 through 77.
   ''' </summary>
   afExceptionHandler_UnexpectedErrorOccured
   afExceptionHandler_ApplicationError
   afExceptionHandler_AnErrorOccured
   afExceptionHandler_FatalError
   afExceptionHandler_UnableToWriteToErrorLog

   ''' <summary>
   ''' This single key is 78, right after afExceptionHandler_UnableToWriteToErrorLog at 77.
   ''' </summary>
   afDataObject_LoadingData

   ''' <summary>
   ''' afStatusBar_Ready is 79 and afStatusBar_Loading is 80, which places the next key at 81.
   ''' </summary>
   afStatusBar_Ready
   afStatusBar_Loading

   ''' <summary>
   ''' afGrid_PopUpMenu_FilterBySelection is 81.
   ''' </summary>
   afGrid_PopUpMenu_FilterBySelection
   ''' <summary>
   ''' The rest of the pop-up menu keys take 82 through 94.
   ''' </summary>
   afGrid_PopUpMenu_FilterExcludingSelection
   afGrid_PopUpMenu_FilterFor
   afGrid_PopUpMenu_RemoveFilter
   afGrid_PopUpMenu_SortAscending
   afGrid_PopUpMenu_SortDescending
   afGrid_PopUpMenu_Copy
   afGrid_PopUpMenu_Delete
   afGrid_PopUpMenu_Paste
   afGrid_PopUpMenu_PasteAppend
   afGrid_PopUpMenu_EnableBlockSelection
   afGrid_PopUpMenu_EnableRowSelection
   afGrid_PopUpMenu_FindAndReplace
   afGrid_PopUpMenu_CheckSpelling

   ''' <summary>
   ''' These three column menu keys are 95 to 97, but the later column menu keys start at 107, so a
   ''' shared prefix does not mean a contiguous range of numbers.
   ''' </summary>
   afGrid_ColumnMenu_PrintPreview
   afGrid_ColumnMenu_RestoreLayout
   afGrid_ColumnMenu_PreviewError

   ''' <summary>
   ''' afGrid_PasteError is 98 and afGrid_PasteInvalidShapeMessage is 99.
   ''' </summary>
   afGrid_PasteError
   afGrid_PasteInvalidShapeMessage

   ''' <summary>
   ''' The export keys take 100 through 105.
   ''' </summary>
   afGrid_Export
   afGrid_ExportPDF
   afGrid_ExportXLS
   afGrid_ExportMHT
   afGrid_ExportHTML
   afGrid_ExportTXT

   ''' <summary>
   ''' afGrid_Info stands alone at 106.
   ''' </summary>
   afGrid_Info

   ''' <summary>
   ''' These four column menu keys take 107 through 110.
   ''' </summary>
   afGrid_ColumnMenu_SelectColumn
   afGrid_ColumnMenu_FreezeColumnLeft
   afGrid_ColumnMenu_FreezeColumnRight
   afGrid_ColumnMenu_UnFreezeColumn

   ''' <summary>
   ''' The assembly store keys take 111 through 115.
   ''' </summary>
   afAssemblyStore_CouldNotFindAssembly
   afAssemblyStore_InvalidAssemblyName
   afAssemblyStore_AssemblyHasNotBeenPublished
   afAssemblyStore_NewVersionAvailableDialogTitle
   afAssemblyStore_NewVersionAvailableDialogText

   ''' <summary>
   ''' afAssemblyEngine_ObjectNotFound is 116 and afAssemblyEngine_SubClassOfFormError is 117.
   ''' </summary>
   afAssemblyEngine_ObjectNotFound
   afAssemblyEngine_SubClassOfFormError

   ''' <summary>
   ''' The change domain keys take 118 through 124.
   ''' </summary>
   afChangeDomain_Title
   afChangeDomain_DomainColumnCaption
   afChangeDomain_DomainNameColumnCaption
   afChangeDomain_CloseAllDomainDepentantForms
   afChangeDomain_KeepFormsOpenAndReload
   afChangeDomain_KeepFormsOpenWithoutReload
   afChangeDomain_NoDomainSelected

   ''' <summary>
   ''' The change password keys take 125 through 130, which leaves 131 for the first mail key.
   ''' </summary>
   afChangePassword_Title
   afChangePassword_OldPassword
   afChangePassword_NewPassword
   afChangePassword_ConfirmPassword
   afChangePassword_IncorrectOldPassword
   afChangePassword_PasswordsDoesNotMatch

   ''' <summary>
   ''' af_Mail_AllMyContactLists is 131, and the mail keys run on to af_Mail_ReplyTo at 201.
   ''' </summary>
   af_Mail_AllMyContactLists
   ''' <summary>
   ''' af_Mail_Bcc is 132, and the 53 keys from here to af_Mail_InsertSignature take 132 through
   ''' 184.
   ''' </summary>
   af_Mail_Bcc
   af_Mail_Cc
   af_Mail_To
   af_Mail_PersonsTab
   af_Mail_SelectAll
   af_Mail_FilterFor
   af_Mail_SavedFilters
   af_Mail_EditFilters
   af_Mail_LastName
   af_Mail_FirstName
   af_Mail_EmailAddress
   af_Mail_Contacts
   af_Mail_ApplyFilter
   af_Mail_PostCode
   af_Mail_City
   af_Mail_PhoneMob
   af_Mail_TDContactLists
   af_Mail_MyContactLists
   af_Mail_TDFilter
   af_Mail_Groups
   af_Mail_GroupID
   af_Mail_DistributionLists
   af_Mail_DomainGroup
   af_Mail_AddressBook
   af_Mail_SelectContacts
   af_Mail_Company
   af_Mail_AddressPicker
   af_Mail_SelectRecipient
   af_Mail_SenderEmail
   af_Mail_EditSignature
   af_Mail_Open
   af_Mail_SaveFileStr
   af_Mail_Name
   af_Mail_Type
   af_Mail_FileDownload
   af_Mail_Error
   af_Mail_EmailInvalid
   af_Mail_Warning
   af_Mail_AddRecepientsTo
   af_Mail_SelectSenderAdr
   af_Mail_SaveToShared
   af_Mail_DeleteConfirmation
   af_Mail_DeleteThisMessage
   af_Mail_From
   af_Mail_ReadReceipt
   af_Mail_ToBtn
   af_Mail_AttachBtn
   af_Mail_Subject
   af_Mail_Send
   af_Mail_SaveAsDraft
   af_Mail_AttachFile
   af_Mail_Print
   af_Mail_InsertSignature

   ''' <summary>
   ''' This continues the mail block without a gap, so af_Mail_Reply is 185.
   ''' </summary>
   af_Mail_Reply
   ''' <summary>
   ''' af_Mail_ReplyAll is 186, and the numbers rise by one per line to the end of the enum.
   ''' </summary>
   af_Mail_ReplyAll
   af_Mail_Forward
   af_Mail_Insert
   af_Mail_File
   af_Mail_Tools
   af_Mail_Signature
   af_Mail_ViewPerson
   af_Mail_Message
   af_Mail_MessageSaved
   af_Mail_MessageSavedToDrafts
   af_Mail_MessageSaveTheMessage
   af_Mail_Delete
   af_Mail_PriorityHigh
   af_Mail_PriorityNormal
   af_Mail_PriorityLow
   ''' <summary>
   ''' This is the highest value, so the enum has 202 members, and a key appended after it would be
   ''' 202.
   ''' </summary>
   af_Mail_ReplyTo


  End Enum


End Namespace
