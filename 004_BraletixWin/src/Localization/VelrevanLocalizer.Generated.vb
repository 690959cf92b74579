' Supplies Norwegian text for the framework's VelrevanString identifiers by overriding a single
' lookup method on VelrevanLocalizer. GetLocalizedString maps each listed identifier to a fixed
' literal through one Select Case. It passes every other identifier to the base class, so the
' inherited wording is the fallback for anything not listed here. Nothing is stored between calls;
' each lookup maps an identifier to a string and nothing more. Some texts carry composite-format
' placeholders such as {0} and {1}, or are fragments to be joined around another value, so callers
' supply those pieces; one entry is already formatted before it is returned.
Namespace Localization
''' <summary>
''' Norwegian wording for framework texts. Only GetLocalizedString is overridden, so everything else
''' comes from VelrevanLocalizer.
''' </summary>
Public Class NorwegianLocalizer
    Inherits VelrevanLocalizer

#Region " Members "

    ''' <summary>
    ''' Returns the text for one identifier, built from literals on every call (or, in one case,
    ''' from String.Format), so repeated calls with the same id give equal strings. Because this
    ''' overrides the base lookup, code holding a VelrevanLocalizer reference that is really a
    ''' NorwegianLocalizer gets these texts through normal virtual dispatch.
    ''' </summary>
    Public Overrides Function GetLocalizedString(ByVal id As VelrevanString) As String
        ' Select Case tests the cases from top to bottom and runs only the first match. If the
        ' same identifier were listed twice, the later branch would never be reached, so to change
        ' a text, edit its existing branch rather than adding another.
        Select Case id
			' Branches are grouped by identifier prefix (af_, afForm_, afDataNavigator_ and so
			' on). Each identifier appears once, so the order has no effect on results and a new
			' branch can go anywhere above Case Else.
			Case VelrevanString.af_OK
				Return "OK"
			Case VelrevanString.af_Cancel
				Return "Avbryt"
			Case VelrevanString.af_Confirm
				Return "Bekreft"
			' General delete confirmation; afFileHandler_ConfirmDeleteMessage and
			' afFilterBuilder_ConfirmDeleteFilter below have their own branches, so editing this
			' text does not change those.
			Case VelrevanString.af_ConfirmDelete
				Return "Er du sikker på at du vil slette valgte rader?"
			Case VelrevanString.af_Ascending
				Return "Stigende"
			Case VelrevanString.af_Decending
				Return "Synkende"
			Case VelrevanString.af_Save
				Return "Lagre"
			Case VelrevanString.af_SaveAs
				Return "Lagre som"
			Case VelrevanString.af_Advanced
				Return "Avansert"
			Case VelrevanString.af_Delete
				Return "Slett"
			Case VelrevanString.af_Rename
				Return "Gi nytt navn"
			Case VelrevanString.af_Failed
				Return "Feilet"
			Case VelrevanString.af_Close
				Return "Lukk"
			Case VelrevanString.afForm_SaveCurrentRecord
				' Each ChrW(13)+ChrW(10) pair is a carriage return plus line feed, and two pairs
				' leave one empty line. Formatting with "Ugyldig verdi" therefore yields that
				' text, a blank line, then the question. The {0} placeholder is left unfilled here
				' for the caller to supply.
				Return "{0}" + Microsoft.VisualBasic.ChrW(13) + Microsoft.VisualBasic.ChrW(10) + Microsoft.VisualBasic.ChrW(13) + Microsoft.VisualBasic.ChrW(10) + "Vil du kansellere endringene dine?"
			Case VelrevanString.afForm_SaveCurrentRecordTitle
				Return "Kanseller endringer?"
			Case VelrevanString.afDataNavigator_SearchText
				Return "Søk"
			Case VelrevanString.afDataNavigator_FiltersText
				Return "Filtre"
			Case VelrevanString.afDataNavigator_ButtonMaximumRecord
				Return "Sett Max Antall Rader"
			Case VelrevanString.afDataNavigator_ButtonEditFilter
				Return "Rediger Filter"
			Case VelrevanString.afDataNavigator_ButtonSortOrder
				Return "Sett Sorterings Rekkefølge"
			Case VelrevanString.afDataNavigator_ButtonReloadData
				Return "Oppdater Data"
			Case VelrevanString.afDataNavigator_SetSortOrder_SortBy
				Return "Sorter etter"
			Case VelrevanString.afDataNavigator_SetSortOrder_ThenBy
				Return "Deretter etter"
			Case VelrevanString.afDataNavigator_SetSortOrder_Title
				Return "Sortering"
			Case VelrevanString.afDataNavigator_SetMaxRecords_Title
				Return "Sett Max Rader"
			' The trailing space after the sentence is part of the value, so any text appended
			' directly to it follows with a gap.
			Case VelrevanString.afDataNavigator_SetMaxRecords_Text
				Return "Bruk glideren eller skriv in max antall rader du vil vise. "
			Case VelrevanString.afDataNavigator_SetMaxRecords_Suggestlink
				Return "Klikk her for å automatisk bestemme tilkoblings hastigheten."
			Case VelrevanString.afDataNavigator_SetMaxRecords_MaxRecordCount
				' Ends with a colon and a space so a number can be appended directly: "Max antall
				' rader: " & 500 gives "Max antall rader: 500".
				Return "Max antall rader: "
			Case VelrevanString.afDataNavigator_SetMaxRecords_SetAsDefault
				Return "Sett som standard"
			' The parentheses are part of the returned text, not formatting syntax.
			Case VelrevanString.afDataNavigator_SetMaxRecords_NoLimitText
				Return "(ubegrenset)"
			' Returns the same wording as afDataNavigator_ButtonEditFilter, but the two are
			' separate branches, so editing one leaves the other unchanged.
			Case VelrevanString.afDataNavigator_EditFilter_Title
				Return "Rediger Filter"
			Case VelrevanString.afDataNavigator_SetDefaultFilterTitle
				Return "Sett Standard Filter"
			' This entry and the next are two halves of one question: the first ends in a space
			' and the second starts with one. Joining them around a filter name, as in "Ønsker du
			' å sette " & "Aktive" & " som standard filter?", gives correctly spaced text;
			' trimming either piece would run the words together.
			Case VelrevanString.afDataNavigator_SetDefaultFilterConfirm1
				Return "Ønsker du å sette "
			Case VelrevanString.afDataNavigator_SetDefaultFilterConfirm2
				Return " som standard filter?"
			Case VelrevanString.afFilterBuilder_FilterInfo
				Return "Filter Information"
			Case VelrevanString.afFilterBuilder_SavedFilters
				Return "Lagrede Filtre:"
			Case VelrevanString.afFilterBuilder_Sharing
				Return "Deling..."
			Case VelrevanString.afFilterBuilder_FilterBuilderTab
				Return "Filter Bygger"
			Case VelrevanString.afFilterBuilder_SaveDialogTitle
				Return "Lagre Filter"
			Case VelrevanString.afFilterBuilder_SaveDialogEnterFilterName
				Return "Skriv inn navn på filteret"
			' The placeholder is wrapped in literal single quotes, while the already-exists text
			' below leaves {0} bare. Each takes one argument, the filter name.
			Case VelrevanString.afFilterBuilder_SaveDialogReplaceFilterText
				Return "Er du sikker på du vil erstatte filteret '{0}'"
			Case VelrevanString.afFilterBuilder_SaveDialogAlreadyExistsText
				Return "Et filter med navnet {0} finnes allerede. Vennligst skriv inn et nytt navn."
			Case VelrevanString.afFilterBuilder_FilterRenameFailed
				Return "Endring av filternavn feilet"
			Case VelrevanString.afFilterBuilder_ConfirmDeleteFilter
				Return "Er du sikker på du vil slette dette filteret?"
			Case VelrevanString.afFilterBuilder_ConfirmDeleteTitle
				Return "Bekreft Sletting"
			Case VelrevanString.afFilterBuilder_BlankFilterCriteria
				Return "Filter er tom. Vennligst legg til kriterier til filteret før du lagrer."
			Case VelrevanString.afFilterBuilder_OptionalHeaderText
				Return "Optional header text (on top of each page):"
			Case VelrevanString.afFilterBuilder_OptionalComment
				Return "Optional comment (at the end of the report):"
			Case VelrevanString.afFileHandler_ConfirmDeleteMessage
				Return "Er du sikker på du vil slette de valgte filene?"
			Case VelrevanString.afFileHandler_UploadIsDisabled
				Return "Opplasting av filer er deaktivert"
			Case VelrevanString.afFileHandler_UploadButtonHint
				Return "Last opp"
			Case VelrevanString.afFileHandler_DownloadAndOpenButtonHint
				Return "Last ned og åpne"
			Case VelrevanString.afFileHandler_DownloadAndSaveButtonHint
				Return "Last ned og lagre"
			Case VelrevanString.afFileHandler_DeleteButtonHint
				Return "Slett"
			Case VelrevanString.afFileTransferDialog_NoFilesSelected
				Return "Ingen filer valgt"
			' The trailing space separates the prefix from a file name appended after it.
			Case VelrevanString.afFileTransferDialog_FileNamePrefix
				Return "Filnavn: "
			Case VelrevanString.afFileTransferDialog_Downloading
				Return "Laster ned"
			Case VelrevanString.afFileTransferDialog_Uploading
				Return "Laster opp"
			' Two placeholders: {0} is the current file number and {1} the total, so String.Format
			' with 2 and 5 gives "Laster ned fil 2 av 5". Swapping them in the text would swap the
			' numbers in the output; the uploading text below follows the same order.
			Case VelrevanString.afFileTransferDialog_DownloadingFileOf
				Return "Laster ned fil {0} av {1}"
			Case VelrevanString.afFileTransferDialog_UploadingFileOf
				Return "Laster opp fil {0} av {1}"
			Case VelrevanString.afFileTransferDialog_FileNotFound
				Return "Finner ikke filen"
			Case VelrevanString.afExceptionHandler_UnexpectedErrorOccured
				Return "En uventet feil oppstod."
			Case VelrevanString.afExceptionHandler_ApplicationError
				Return "Applikasjons feil"
			Case VelrevanString.afExceptionHandler_FatalError
				Return "Fatal feil"
			Case VelrevanString.afExceptionHandler_UnableToWriteToErrorLog
				Return "Kunne ikke skrive til error loggen.Vennligst kontakt support med følgende feilmelding:"
			Case VelrevanString.afDataObject_LoadingData
				Return "Laster data..."
			Case VelrevanString.afStatusBar_Ready
				Return "Klar"
			Case VelrevanString.afStatusBar_Loading
				Return "Laster"
			Case VelrevanString.afGrid_PopUpMenu_FilterBySelection
				Return "Filtrer Etter Merking"
			Case VelrevanString.afGrid_PopUpMenu_FilterExcludingSelection
				Return "Filtrer Uten Merking"
			Case VelrevanString.afGrid_PopUpMenu_FilterFor
				Return "Filtrer:"
			Case VelrevanString.afGrid_PopUpMenu_RemoveFilter
				Return "Fjern Filter"
			Case VelrevanString.afGrid_PopUpMenu_SortAscending
				Return "Sorter Stigende"
			Case VelrevanString.afGrid_PopUpMenu_SortDescending
				Return "Sorter Synkende"
			Case VelrevanString.afGrid_PopUpMenu_Copy
				Return "Kopier"
			Case VelrevanString.afGrid_PopUpMenu_Paste
				Return "Lim Inn"
			Case VelrevanString.afGrid_PopUpMenu_PasteAppend
				Return "Legg til"
			Case VelrevanString.afGrid_PopUpMenu_EnableBlockSelection
				Return "Aktiver celle utvalg"
			Case VelrevanString.afGrid_PopUpMenu_EnableRowSelection
				Return "Aktiver rad utvalg"
			Case VelrevanString.afGrid_PopUpMenu_FindAndReplace
				Return "Søk og erstatt"
			Case VelrevanString.afGrid_ColumnMenu_PrintPreview
				Return "Forhåndsvis"
			Case VelrevanString.afGrid_ColumnMenu_PreviewError
				Return "En feil oppstod under forhåndsvisning"
			Case VelrevanString.afGrid_ColumnMenu_FreezeColumnLeft
				Return "Frys kolonne venstre"
			Case VelrevanString.afGrid_ColumnMenu_FreezeColumnRight
				Return "Frys kolonne til høyre"
			Case VelrevanString.afGrid_ColumnMenu_UnFreezeColumn
				Return "Un-frys kolonne"
			Case VelrevanString.afGrid_PasteInvalidShapeMessage
				Return "Det kopierte område stemmer ikke overense med område du limer inn i."
			Case VelrevanString.afGrid_PasteError
				Return "Følgende feil skjedde under innliming av data"
			' Returned unformatted; the caller fills {0}.
			Case VelrevanString.afAssemblyStore_CouldNotFindAssembly
				Return "Kunne ikke finne {0}"
			Case VelrevanString.afAssemblyStore_InvalidAssemblyName
				Return "Ugyldig assembly navn: {0}"
			Case VelrevanString.afAssemblyStore_AssemblyHasNotBeenPublished
				Return "Assembly har ikke blitt publisert"
			' Unlike the other entries, this one is formatted before it is returned: String.Format
			' puts Environment.NewLine where {0} stands, so the caller receives two lines and no
			' placeholder. On Windows, Environment.NewLine is the same CR LF pair that the
			' save-record message above writes out with ChrW.
			Case VelrevanString.afAssemblyStore_NewVersionAvailableDialogTitle
				Return String.Format("Det finnes en ny versjon tilgjengelig.{0}Start applikasjonen på ny for å bruke siste versjon", Environment.NewLine)
			Case VelrevanString.afAssemblyStore_NewVersionAvailableDialogText
				Return "Ny versjon tilgjengelig"
			' The single quotes around {0} appear literally in the output.
			Case VelrevanString.afAssemblyEngine_ObjectNotFound
				Return "Kan ikke finne objekt '{0}'!"
			Case VelrevanString.afAssemblyEngine_SubClassOfFormError
				Return "Ugyldig type. {0} må være en sub klasse af form"
			Case VelrevanString.afChangeDomain_Title
				Return "Endre Domene"
			Case VelrevanString.afChangeDomain_DomainColumnCaption
				Return "Domene"
			Case VelrevanString.afChangeDomain_DomainNameColumnCaption
				Return "Domene Navn"
			Case VelrevanString.afChangeDomain_CloseAllDomainDepentantForms
				Return "Lukk alle domene avhengige former"
			Case VelrevanString.afChangeDomain_KeepFormsOpenAndReload
				Return "La formene være åpne og last data for nytt domene"
			Case VelrevanString.afChangeDomain_KeepFormsOpenWithoutReload
				Return "La formene være åpne uten å laste data"
			Case VelrevanString.afChangeDomain_NoDomainSelected
				Return "Ingen domene valgt"
			Case VelrevanString.afChangePassword_Title
				Return "Endre Passord"
			Case VelrevanString.afChangePassword_OldPassword
				Return "Gammel Passord"
			Case VelrevanString.afChangePassword_NewPassword
				Return "Nytt Passord"
			Case VelrevanString.afChangePassword_ConfirmPassword
				Return "Bekreft Passord"
			Case VelrevanString.afChangePassword_IncorrectOldPassword
				Return "Gammelt passord er feil"
			Case VelrevanString.afChangePassword_PasswordsDoesNotMatch
				Return "Nytt og bekreft passord er ikke like"
			' The doubled angle brackets are literal text; String.Format reacts only to braces, so
			' they pass through any formatting untouched.
			Case VelrevanString.af_Mail_AllMyContactLists
				Return "<<All my Contact Lists>>"
			Case VelrevanString.af_Mail_Bcc
				Return "Bcc:"
			Case VelrevanString.af_Mail_Cc
				Return "Cc:"
			Case VelrevanString.af_Mail_To
				Return "To:"
			Case VelrevanString.af_Mail_PersonsTab
				Return "Persons (CRM)"
			Case VelrevanString.af_Mail_SelectAll
				Return "Select All"
			Case VelrevanString.af_Mail_FilterFor
				Return "Filter For:"
			Case VelrevanString.af_Mail_SavedFilters
				Return "Saved Filters:"
			Case VelrevanString.af_Mail_EditFilters
				Return "Edit Filters"
			Case VelrevanString.af_Mail_LastName
				Return "Last Name"
			Case VelrevanString.af_Mail_FirstName
				Return "First Name"
			Case VelrevanString.af_Mail_EmailAddress
				Return "EMail Address"
			Case VelrevanString.af_Mail_Contacts
				Return "Contacts"
			Case VelrevanString.af_Mail_ApplyFilter
				Return "Apply Filter"
			Case VelrevanString.af_Mail_PostCode
				Return "Post Code"
			Case VelrevanString.af_Mail_City
				Return "City"
			Case VelrevanString.af_Mail_PhoneMob
				Return "Phone Mob."
			Case VelrevanString.af_Mail_TDContactLists
				Return "TD Contact Lists"
			Case VelrevanString.af_Mail_MyContactLists
				Return "My Contact Lists:"
			Case VelrevanString.af_Mail_TDFilter
				Return "TeamDoc Filter:"
			Case VelrevanString.af_Mail_Groups
				Return "Groups"
			Case VelrevanString.af_Mail_GroupID
				Return "GroupID"
			Case VelrevanString.af_Mail_DistributionLists
				Return "Distribution Lists"
			Case VelrevanString.af_Mail_DomainGroup
				Return "Domain Group"
			Case VelrevanString.af_Mail_AddressBook
				Return "AddressBook"
			Case VelrevanString.af_Mail_SelectContacts
				Return "Select Contacts"
			Case VelrevanString.af_Mail_Company
				Return "Company"
			Case VelrevanString.af_Mail_AddressPicker
				Return "Address Picker"
			Case VelrevanString.af_Mail_SelectRecipient
				Return "Select Recipient"
			Case VelrevanString.af_Mail_SenderEmail
				Return "Sender Email:"
			Case VelrevanString.af_Mail_EditSignature
				Return "Edit Signature"
			Case VelrevanString.af_Mail_Open
				Return "Open"
			Case VelrevanString.af_Mail_SaveFileStr
				Return "Do you want to open or save this file?"
			Case VelrevanString.af_Mail_Name
				Return "Name:"
			Case VelrevanString.af_Mail_Type
				Return "Type:"
			Case VelrevanString.af_Mail_FileDownload
				Return "File Download"
			Case VelrevanString.af_Mail_Error
				Return "Error"
			' {0} takes the address being reported and appears inside literal single quotes.
			Case VelrevanString.af_Mail_EmailInvalid
				Return "Email address '{0}' is not valid."
			Case VelrevanString.af_Mail_Warning
				Return "Warning"
			Case VelrevanString.af_Mail_AddRecepientsTo
				Return "Please add recipient(s)"
			Case VelrevanString.af_Mail_SelectSenderAdr
				Return "This user does not have a mailox created."
			Case VelrevanString.af_Mail_SaveToShared
				Return "Do you want to save a copy to Shared Archive?"
			Case VelrevanString.af_Mail_DeleteConfirmation
				Return "Delete Confirmation"
			Case VelrevanString.af_Mail_DeleteThisMessage
				Return "Are you sure you want to delete this message?"
			Case VelrevanString.af_Mail_From
				Return "From:"
			Case VelrevanString.af_Mail_ReadReceipt
				Return "Read Receipt"
			' The trailing dots here and in the next entry are part of the label text.
			Case VelrevanString.af_Mail_ToBtn
				Return "To..."
			Case VelrevanString.af_Mail_AttachBtn
				Return "Attach..."
			Case VelrevanString.af_Mail_Subject
				Return "Subject:"
			Case VelrevanString.af_Mail_Send
				Return "Send"
			Case VelrevanString.af_Mail_SaveAsDraft
				Return "Save As Draft"
			Case VelrevanString.af_Mail_AttachFile
				Return "Attach File"
			Case VelrevanString.af_Mail_Print
				Return "Print"
			Case VelrevanString.af_Mail_InsertSignature
				Return "Insert Signature"
			Case VelrevanString.af_Mail_Reply
				Return "Reply"
			Case VelrevanString.af_Mail_ReplyAll
				Return "Reply All"
			Case VelrevanString.af_Mail_Forward
				Return "Forward"
			Case VelrevanString.af_Mail_Insert
				Return "Insert"
			Case VelrevanString.af_Mail_File
				Return "File"
			Case VelrevanString.af_Mail_Tools
				Return "Tools"
			Case VelrevanString.af_Mail_Signature
				Return "Signature"
			Case VelrevanString.af_Mail_ViewPerson
				Return "View Person"
			Case VelrevanString.af_Mail_Message
				Return "Message"
			Case VelrevanString.af_Mail_MessageSaved
				Return "Message Saved"
			Case VelrevanString.af_Mail_MessageSavedToDrafts
				Return "Message saved to Drafts folder"
			Case VelrevanString.af_Mail_MessageSaveTheMessage
				Return "Save the message?"
			Case VelrevanString.af_Mail_Delete
				Return "Delete"
			Case VelrevanString.af_Mail_PriorityHigh
				Return "High priority"
			Case VelrevanString.af_Mail_PriorityNormal
				Return "Normal priority"
			Case VelrevanString.af_Mail_PriorityLow
				Return "Low priority"
			Case VelrevanString.af_Mail_ReplyTo
				Return "Reply To:"
            ' Any identifier with no branch above falls through to the base class wording, so a
            ' missing branch shows the inherited text rather than failing. Adding a branch
            ' overrides only that identifier.
            Case Else
                Return MyBase.GetLocalizedString(id)
        End Select
    End Function

#End Region

End Class
End Namespace
