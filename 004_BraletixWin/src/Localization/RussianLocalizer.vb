' Supplies Russian display text for the VelrevanString ids used across the Windows client: forms,
' the data navigator, the filter builder, file transfer, error handling, grid menus, assembly
' loading, the domain and password dialogs and the mail module. RussianLocalizer inherits
' VelrevanLocalizer and overrides its lookup, GetLocalizedString, so code holding a
' VelrevanLocalizer reference gets Russian wording for the ids listed here. The lookup is a single
' Select Case in which each branch returns a literal, and ids with no branch fall through to the
' base implementation. Several strings contain {0} or {1} placeholders and are returned
' unformatted, so the caller must supply those values.
Namespace Localization

    '<summary> RussianLocalizer </summary>
    Public Class RussianLocalizer
        Inherits VelrevanLocalizer

        ''' <summary>
        ''' Returns the Russian wording for each listed VelrevanString id. Every id without a Case
        ''' here falls back to the base class at the end.
        ''' </summary>
        Public Overrides Function GetLocalizedString(ByVal id As VelrevanString) As String
            ' Each Case Is = branch compares id for equality with one enum member, and the
            ' branches are checked from top to bottom, so the first equal member decides the
            ' result. Every branch ends in Return, so a new id needs a Case with its own Return. A
            ' Case without a Return would leave the Select and get the base-class text instead. If
            ' two enum members ever shared one underlying value, only the earlier Case could be
            ' reached.
            Select Case id
                Case Is = VelrevanString.af_OK
                    ' The text matches the usual English label. Returning it here still keeps this
                    ' id from reaching the base implementation, whatever that would return.
                    Return "OK"
                Case Is = VelrevanString.af_Cancel
                    Return "Отменить"
                Case Is = VelrevanString.af_Confirm
                    Return "Подтвердить"
                Case Is = VelrevanString.af_ConfirmDelete
                    ' The wording refers to the selected rows in the plural, so it suits deleting
                    ' one row or several.
                    Return "Вы уверены, что хотите удалить выбранные строки?"
                Case Is = VelrevanString.af_Ascending
                    Return "Возрастающий"
                Case Is = VelrevanString.af_Decending
                    Return "Убывающий"
                Case Is = VelrevanString.af_Save
                    Return "Сохранить"
                Case Is = VelrevanString.af_SaveAs
                    Return "Сохранить как"
                Case Is = VelrevanString.af_Advanced
                    Return "Дополнительно"
                Case Is = VelrevanString.af_Delete
                    Return "Удалить"
                Case Is = VelrevanString.af_Rename
                    Return "Переименовать"
                Case Is = VelrevanString.af_Failed
                    Return "Неудалось"
                Case Is = VelrevanString.af_Close
                    Return "Закрыть"
                    'Forms
                Case Is = VelrevanString.afForm_SaveCurrentRecord
                    ' The {0} slot comes first, followed by two vbCrLf pairs, so the caller's text
                    ' appears above an empty line and then the question. For example, formatting
                    ' with "Record 12 was modified" gives that sentence, a blank line, and then
                    ' the Russian question asking whether to discard the changes. Removing one
                    ' vbCrLf would remove the blank line.
                    Return "{0}" & vbCrLf & vbCrLf & "Хотите ли Вы отменить свои изменения?"
                Case Is = VelrevanString.afForm_SaveCurrentRecordTitle
                    ' This title goes with the message above. Both ask whether to discard (cancel)
                    ' the changes, not whether to save them.
                    Return "Отменить изменения?"
                    'DataNavigator.
                Case Is = VelrevanString.afDataNavigator_SearchText
                    Return "Искать"
                Case Is = VelrevanString.afDataNavigator_FiltersText
                    Return "Фильтры"
                Case Is = VelrevanString.afDataNavigator_ButtonMaximumRecord
                    Return "Установить максимальное количество записей"
                Case Is = VelrevanString.afDataNavigator_ButtonEditFilter
                    ' This is the caption for the navigator button that opens the filter editor;
                    ' the editor's window title is afDataNavigator_EditFilter_Title further down.
                    Return "Отредактировать фильтер"
                Case Is = VelrevanString.afDataNavigator_ButtonSortOrder
                    Return "Установить порядок сортировки"
                Case Is = VelrevanString.afDataNavigator_ButtonReloadData
                    Return "Перезагрузить данные"
                Case Is = VelrevanString.afDataNavigator_SetSortOrder_SortBy
                    ' "Sort by" labels the first sort key in the sort-order dialog. The ThenBy
                    ' text below labels the later keys.
                    Return "Сортировать по"
                Case Is = VelrevanString.afDataNavigator_SetSortOrder_ThenBy
                    Return "Тогда по"
                Case Is = VelrevanString.afDataNavigator_SetSortOrder_Title
                    Return "Сортировка"
                Case Is = VelrevanString.afDataNavigator_SetMaxRecords_Title
                    Return "Установка максимального количества записей"
                Case Is = VelrevanString.afDataNavigator_SetMaxRecords_Text
                    ' The vbCrLf splits the instruction into two lines, and the space after the
                    ' final period is part of the returned text.
                    Return "Используйте ползунок или введите максимальное количество записей," & vbCrLf & "которое вы хотите отобразить. "
                Case Is = VelrevanString.afDataNavigator_SetMaxRecords_Suggestlink
                    ' This is link text that invites the user to click to find the best connection
                    ' speed.
                    Return "Нажмите здесь, чтобы определить лучшую скорость подключения"
                Case Is = VelrevanString.afDataNavigator_SetMaxRecords_MaxRecordCount
                    ' The string ends with a colon and a space, so a count appended directly reads
                    ' naturally. For example, appending 500 gives the label followed by "500".
                    Return "Максимальное количество записей: "
                Case Is = VelrevanString.afDataNavigator_SetMaxRecords_SetAsDefault
                    Return "Использовать по умолчанию"
                Case Is = VelrevanString.afDataNavigator_SetMaxRecords_NoLimitText
                    ' The text is in parentheses, which suits showing it next to or in place of a
                    ' number when there is no record limit.
                    Return "(без ограничений)"
                Case Is = VelrevanString.afDataNavigator_EditFilter_Title
                    Return "Редактирование фильтра"

                    'Filter Builder
                Case Is = VelrevanString.afFilterBuilder_FilterInfo
                    Return "Filter Information"
                Case Is = VelrevanString.afFilterBuilder_SavedFilters
                    ' This text is identical to af_Mail_SavedFilters in the mail section. The two
                    ' ids are separate, so changing one leaves the other as it is.
                    Return "Сохранённые фильтры:"
                Case Is = VelrevanString.afFilterBuilder_Sharing
                    Return "Совместное использование..."
                Case Is = VelrevanString.afFilterBuilder_FilterBuilderTab
                    Return "Редактор фильтров"
                Case Is = VelrevanString.afFilterBuilder_SaveDialogTitle
                    Return "Сохранение фильтра"
                Case Is = VelrevanString.afFilterBuilder_SaveDialogEnterFilterName
                    Return "Пожалуйста введите имя фильтра"
                Case Is = VelrevanString.afFilterBuilder_SaveDialogReplaceFilterText
                    ' {0} sits inside single quotes, so the filter name the caller supplies
                    ' appears quoted in the confirmation.
                    Return "Вы уверенный, что хотите заменить фильтр '{0}'"
                Case Is = VelrevanString.afFilterBuilder_SaveDialogAlreadyExistsText
                    ' Unlike the replace prompt above, {0} here has no quotes, so the duplicate
                    ' filter name appears bare in the sentence.
                    Return "Фильтр под именем {0} уже существует для этого хранилища данных. Пожалуйста введите другое имя."
                Case Is = VelrevanString.afFilterBuilder_FilterRenameFailed
                    Return "Переименование фильтра не удалось"
                Case Is = VelrevanString.afFilterBuilder_ConfirmDeleteFilter
                    Return "Вы уверенный, что хотите удалить этот фильтр?"
                Case Is = VelrevanString.afFilterBuilder_ConfirmDeleteTitle
                    Return "Подтвердить удаление"
                Case Is = VelrevanString.afFilterBuilder_BlankFilterCriteria
                    ' This message tells the user the filter is empty and asks them to add
                    ' criteria before saving.
                    Return "Фильтр пуст. Пожалуйста, добавьте критерии для фильтра перед сохранением."
                Case Is = VelrevanString.afFilterBuilder_OptionalHeaderText
                    Return "Optional header text (on top of each page):"
                Case Is = VelrevanString.afFilterBuilder_OptionalComment
                    Return "Optional comment (at the end of the report):"

                    'FileHandler
                Case Is = VelrevanString.afFileHandler_ConfirmDeleteMessage
                    ' The wording refers to the selected files in the plural, matching the grid's
                    ' row-deletion prompt in form.
                    Return "Действительно ли Вы хотите удалить выбранные файлы?"
                Case Is = VelrevanString.afFileHandler_UploadIsDisabled
                    Return "Загрузка отключена"
                Case Is = VelrevanString.afFileHandler_UploadButtonHint
                    Return "Загрузить"
                Case Is = VelrevanString.afFileHandler_DownloadAndOpenButtonHint
                    Return "Скачать и открыть"
                Case Is = VelrevanString.afFileHandler_DownloadAndSaveButtonHint
                    Return "Скачать и сохранить"
                Case Is = VelrevanString.afFileHandler_DeleteButtonHint
                    Return "Удалить"

                    'FileTransferDialog
                Case Is = VelrevanString.afFileTransferDialog_NoFilesSelected
                    Return "Нет выбранных файлов"
                Case Is = VelrevanString.afFileTransferDialog_FileNamePrefix
                    ' The trailing space after the colon lets a file name be concatenated directly
                    ' after this prefix.
                    Return "Имя файла: "
                Case Is = VelrevanString.afFileTransferDialog_Downloading
                    Return "Скачивается"
                Case Is = VelrevanString.afFileTransferDialog_Uploading
                    Return "Загружается"
                Case Is = VelrevanString.afFileTransferDialog_DownloadingFileOf
                    ' It takes two placeholders, the current file number in {0} and the total in
                    ' {1}. For example, formatting with 2 and 5 gives the Russian for "Downloading
                    ' file 2 of 5".
                    Return "Скачивается файл {0} из {1}"
                Case Is = VelrevanString.afFileTransferDialog_UploadingFileOf
                    ' This uses the same two-placeholder pattern as the download text above, with
                    ' the upload verb. The argument order must stay the same, current number first
                    ' and total second.
                    Return "Загружается файл {0} из {1}"
                Case Is = VelrevanString.afFileTransferDialog_FileNotFound
                    Return "Файл не найден"

                    '   ExceptionHandler
                Case Is = VelrevanString.afExceptionHandler_UnexpectedErrorOccured
                    Return "Произошла неожиданная ошибка."
                Case Is = VelrevanString.afExceptionHandler_ApplicationError
                    Return "Ошибка приложения"
                Case Is = VelrevanString.afExceptionHandler_FatalError
                    Return "Фатальная ошибка"
                Case Is = VelrevanString.afExceptionHandler_UnableToWriteToErrorLog
                    ' The sentence ends with a colon, so it expects the error details to follow it
                    ' when shown to the user.
                    Return "Запись в журнал ошибок невозможна. Пожалуйста свяжитесь с поддержкой со следующей информацией:"

                    'Data Object
                Case Is = VelrevanString.afDataObject_LoadingData
                    ' The ellipsis is part of the literal. The status-bar loading text below has
                    ' no ellipsis, so the two are not interchangeable.
                    Return "Загрузка данных..."

                    'af3.win.StatusBar
                Case Is = VelrevanString.afStatusBar_Ready
                    ' "Ready" and "Loading" below are short status-bar texts, kept brief to fit a
                    ' status panel.
                    Return "Готово"
                Case Is = VelrevanString.afStatusBar_Loading
                    Return "Загрузка"

                    'Grid 'Popup menu
                Case Is = VelrevanString.afGrid_PopUpMenu_FilterBySelection
                    Return "Фильтровать по выбору"
                Case Is = VelrevanString.afGrid_PopUpMenu_FilterExcludingSelection
                    Return "Фильтровать исключая выбранное"
                Case Is = VelrevanString.afGrid_PopUpMenu_FilterFor
                    ' This returns the same wording as af_Mail_FilterFor, so the grid menu and the
                    ' mail module show the same label through two independent ids.
                    Return "Фильтровать:"
                Case Is = VelrevanString.afGrid_PopUpMenu_RemoveFilter
                    Return "Удалить фильтр"
                Case Is = VelrevanString.afGrid_PopUpMenu_SortAscending
                    Return "Сортировать по возрастанию"
                Case Is = VelrevanString.afGrid_PopUpMenu_SortDescending
                    Return "Сортировать по убыванию"
                Case Is = VelrevanString.afGrid_PopUpMenu_Copy
                    Return "Копировать"
                Case Is = VelrevanString.afGrid_PopUpMenu_Paste
                    ' The same Russian word is returned for af_Mail_Insert. Here it means paste in
                    ' the grid menu, and there it means insert in the mail window.
                    Return "Вставить"
                Case Is = VelrevanString.afGrid_PopUpMenu_EnableBlockSelection
                    Return "Разрешить выбор блока"
                Case Is = VelrevanString.afGrid_PopUpMenu_EnableRowSelection
                    Return "Разрешить выбор строки"
                Case Is = VelrevanString.afGrid_PopUpMenu_FindAndReplace
                    Return "Найти и заменить"
                Case Is = VelrevanString.afGrid_ColumnMenu_PrintPreview
                    Return "Предварительный просмотр"
                Case Is = VelrevanString.afGrid_ColumnMenu_PreviewError
                    Return "При просмотре сетки произошла ошибка"
                Case Is = VelrevanString.afGrid_ColumnMenu_FreezeColumnLeft
                    ' This and the next two ids cover pinning a column to the left edge, pinning
                    ' it to the right edge, and releasing the pin.
                    Return "Зафиксировать Колонку с Лево"
                Case Is = VelrevanString.afGrid_ColumnMenu_FreezeColumnRight
                    Return "Зафиксировать Колонку с Права"
                Case Is = VelrevanString.afGrid_ColumnMenu_UnFreezeColumn
                    Return "Снять Закрепление Колонки"
                Case Is = VelrevanString.afGrid_PasteInvalidShapeMessage
                    ' This message is shown when the copied block and the target block differ in
                    ' size or shape, so the paste cannot map cell to cell.
                    Return "Область копии и область вставки не того же размера и формы."
                Case Is = VelrevanString.afGrid_PasteError
                    ' The message introduces the error raised while pasting values into the grid,
                    ' so the error text is expected to follow it.
                    Return "Следующая ошибка произошла, вставляя значения в сетку"


                Case Is = VelrevanString.afAssemblyStore_CouldNotFindAssembly
                    ' {0} receives the name of the item that could not be found, and it comes
                    ' first in the sentence.
                    Return "{0} не найдено"
                Case Is = VelrevanString.afAssemblyStore_InvalidAssemblyName
                    ' {0} is the rejected assembly name, placed after the colon.
                    Return "Неверное имя сборки: {0}"
                Case Is = VelrevanString.afAssemblyStore_AssemblyHasNotBeenPublished
                    Return "Сборка не была опубликована"
                Case Is = VelrevanString.afAssemblyStore_NewVersionAvailableDialogTitle
                    ' Environment.NewLine, which is CRLF on Windows, splits this text into two
                    ' lines: the announcement and the request to restart the application.
                    Return "Доступна новая версия." & Environment.NewLine & "Перезапустите приложение, чтобы получить последнюю версию"
                Case Is = VelrevanString.afAssemblyStore_NewVersionAvailableDialogText
                    Return "Доступна новая версия"
                Case Is = VelrevanString.afAssemblyEngine_ObjectNotFound
                    ' {0} sits in single quotes and holds the name of the object whose type or
                    ' assembly could not be found.
                    Return "Объект '{0}' или его сборка не найдены!"
                Case Is = VelrevanString.afAssemblyEngine_SubClassOfFormError
                    ' {0} holds the name of the type that was expected to be a subclass of Form.
                    Return "Ожидаелось, что {0} является подклассом формы"

                    'ChangeDomain
                Case Is = VelrevanString.afChangeDomain_Title
                    Return "Смена домена"
                Case Is = VelrevanString.afChangeDomain_DomainColumnCaption
                    Return "Домен"
                Case Is = VelrevanString.afChangeDomain_DomainNameColumnCaption
                    Return "Имя домена"
                Case Is = VelrevanString.afChangeDomain_CloseAllDomainDepentantForms
                    ' This and the next two texts describe the three ways the open forms can be
                    ' handled after a domain change: close them, keep them and reload, or keep
                    ' them without reloading.
                    Return "Закрыть все зависимые от домена формы"
                Case Is = VelrevanString.afChangeDomain_KeepFormsOpenAndReload
                    Return "Оставить формы открытыми и перезагрузить данные для нового домена"
                Case Is = VelrevanString.afChangeDomain_KeepFormsOpenWithoutReload
                    Return "Оставить формы открытыми без перезагрузки данных"
                Case Is = VelrevanString.afChangeDomain_NoDomainSelected
                    ' This message is shown when the user confirms the domain dialog without
                    ' choosing a domain.
                    Return "Не выбран домен"

                    'Change Password
                Case Is = VelrevanString.afChangePassword_Title
                    Return "Смена пароля"
                Case Is = VelrevanString.afChangePassword_OldPassword
                    Return "Старый пароль"
                Case Is = VelrevanString.afChangePassword_NewPassword
                    Return "Новый пароль"
                Case Is = VelrevanString.afChangePassword_ConfirmPassword
                    Return "Подтвердить пароль"
                Case Is = VelrevanString.afChangePassword_IncorrectOldPassword
                    Return "Неверный старый пароль"
                Case Is = VelrevanString.afChangePassword_PasswordsDoesNotMatch
                    ' This message is shown when the new password and its confirmation differ.
                    Return "Новый пароль и подтверждённый пароль не совпадают"

                    'Mail Module 
                Case Is = VelrevanString.af_Mail_AllMyContactLists
                    ' The double angle brackets are part of the literal and mark this entry as an
                    ' aggregate choice rather than a single contact list.
                    Return "<<Все мои списки контактов>>"
                Case Is = VelrevanString.af_Mail_Bcc
                    Return "Скрытая копия:"
                Case Is = VelrevanString.af_Mail_Cc
                    Return "Копия:"
                Case Is = VelrevanString.af_Mail_To
                    Return "Кому:"
                Case Is = VelrevanString.af_Mail_PersonsTab
                    ' "CRM" stays in Latin letters inside the parentheses.
                    Return "Субъекты (CRM)"
                Case Is = VelrevanString.af_Mail_SelectAll
                    Return "Выбрать всё"
                Case Is = VelrevanString.af_Mail_FilterFor
                    Return "Фильтровать:"
                Case Is = VelrevanString.af_Mail_SavedFilters
                    Return "Сохранённые фильтры:"
                Case Is = VelrevanString.af_Mail_EditFilters
                    Return "Редактировать фильтры"
                Case Is = VelrevanString.af_Mail_LastName
                    Return "Фамилия"
                Case Is = VelrevanString.af_Mail_FirstName
                    Return "Имя"
                Case Is = VelrevanString.af_Mail_EmailAddress
                    Return "Эл.почта"
                Case Is = VelrevanString.af_Mail_Contacts
                    Return "Контакты"
                Case Is = VelrevanString.af_Mail_ApplyFilter
                    Return "Применить фильтр"
                Case Is = VelrevanString.af_Mail_PostCode
                    ' This is the column caption for the postal code.
                    Return "Индекс"
                Case Is = VelrevanString.af_Mail_City
                    Return "Город"
                Case Is = VelrevanString.af_Mail_PhoneMob
                    Return "Моб.тел."
                Case Is = VelrevanString.af_Mail_TDContactLists
                    ' "TD" stays in Latin letters as a prefix in the caption.
                    Return "Списки контактов TD"
                Case Is = VelrevanString.af_Mail_MyContactLists
                    Return "Мои списки контактов:"
                Case Is = VelrevanString.af_Mail_TDFilter
                    Return "Фильтр документов:"
                Case Is = VelrevanString.af_Mail_Groups
                    Return "Группы"
                Case Is = VelrevanString.af_Mail_GroupID
                    Return "Группа"
                Case Is = VelrevanString.af_Mail_DistributionLists
                    Return "Списки распределения"
                Case Is = VelrevanString.af_Mail_DomainGroup
                    Return "Группа домена"
                Case Is = VelrevanString.af_Mail_AddressBook
                    Return "Адресная книжка"
                Case Is = VelrevanString.af_Mail_SelectContacts
                    Return "Выберите адресатов"
                Case Is = VelrevanString.af_Mail_Company
                    Return "Компания"
                Case Is = VelrevanString.af_Mail_AddressPicker
                    Return "Выбор адреса"
                Case Is = VelrevanString.af_Mail_SelectRecipient
                    Return "Выберите адресата"
                Case Is = VelrevanString.af_Mail_SenderEmail
                    Return "Эл.адрес отправителя:"
                Case Is = VelrevanString.af_Mail_EditSignature
                    Return "Радактировать подпись"
                Case Is = VelrevanString.af_Mail_Open
                    Return "Открыть"
                Case Is = VelrevanString.af_Mail_SaveFileStr
                    Return "Вы хотите открыть или сохранить этот файл?"
                Case Is = VelrevanString.af_Mail_Name
                    Return "Название:"
                Case Is = VelrevanString.af_Mail_Type
                    Return "Тип:"
                Case Is = VelrevanString.af_Mail_FileDownload
                    Return "Скачивание файла"
                Case Is = VelrevanString.af_Mail_Error
                    Return "Ошибка"
                Case Is = VelrevanString.af_Mail_EmailInvalid
                    ' {0} is the rejected e-mail address and is shown in single quotes.
                    Return "Адрес '{0}' неправильный."
                Case Is = VelrevanString.af_Mail_Warning
                    Return "Предупреждение"
                Case Is = VelrevanString.af_Mail_AddRecepientsTo
                    Return "Добавьте адресата(тов)"
                Case Is = VelrevanString.af_Mail_SelectSenderAdr
                    ' This text says that no mailbox has been created for the current user.
                    Return "Для данного пользователя не создан почтовый ящик."
                Case Is = VelrevanString.af_Mail_SaveToShared
                    Return "Хотите ли вы сохранить копию в общий архив?"
                Case Is = VelrevanString.af_Mail_DeleteConfirmation
                    Return "Подтверждение удаления"
                Case Is = VelrevanString.af_Mail_DeleteThisMessage
                    Return "Вы уверены что хотите удалить это сообщение?"
                Case Is = VelrevanString.af_Mail_From
                    Return "От:"
                Case Is = VelrevanString.af_Mail_ReadReceipt
                    Return "Подтверждение прочтения"
                Case Is = VelrevanString.af_Mail_ToBtn
                    ' The trailing ellipsis is part of the button caption; the attach button below
                    ' follows the same pattern.
                    Return "Кому..."
                Case Is = VelrevanString.af_Mail_AttachBtn
                    Return "Прикрепить..."
                Case Is = VelrevanString.af_Mail_Subject
                    Return "Тема:"
                Case Is = VelrevanString.af_Mail_Send
                    Return "Отправить"
                Case Is = VelrevanString.af_Mail_SaveAsDraft
                    Return "Сохранить как черновик"
                Case Is = VelrevanString.af_Mail_AttachFile
                    Return "Прикрепить файл"
                Case Is = VelrevanString.af_Mail_Print
                    Return "Печатать"
                Case Is = VelrevanString.af_Mail_InsertSignature
                    Return "Вставить подпись"
                Case Is = VelrevanString.af_Mail_Reply
                    Return "Ответить"
                Case Is = VelrevanString.af_Mail_ReplyAll
                    Return "Ответить всем"
                Case Is = VelrevanString.af_Mail_Forward
                    Return "Переслать"
                Case Is = VelrevanString.af_Mail_Insert
                    Return "Вставить"
                Case Is = VelrevanString.af_Mail_File
                    Return "Файл"
                Case Is = VelrevanString.af_Mail_Tools
                    Return "Инструменты"
                Case Is = VelrevanString.af_Mail_Signature
                    Return "Подпись"
                Case Is = VelrevanString.af_Mail_ViewPerson
                    Return "Личная запись"
                Case Is = VelrevanString.af_Mail_Message
                    Return "Сообщение"
                Case Is = VelrevanString.af_Mail_MessageSaved
                    Return "Сообщение сохранено"
                Case Is = VelrevanString.af_Mail_MessageSavedToDrafts
                    ' The folder name "Drafts" stays in Latin letters inside the Russian sentence.
                    Return "Сообщение сохранено в папку Drafts"
                Case Is = VelrevanString.af_Mail_MessageSaveTheMessage
                    Return "Сохранить сообщение?"
                Case Is = VelrevanString.af_Mail_PriorityHigh
                    Return "Высокий приоритет"
                Case Is = VelrevanString.af_Mail_PriorityNormal
                    Return "Нормальный приоритет"
                Case Is = VelrevanString.af_Mail_PriorityLow
                    Return "Низкий приоритет"
                Case Is = VelrevanString.af_Mail_ReplyTo
                    ' This label for the reply-to field combines "Reply" and "To" and ends with a
                    ' colon like the other address field labels.
                    Return "Ответить Кому:"
            End Select

            ' Control reaches this line only when no Case above matched, because every Case
            ' returns. Any VelrevanString value not listed above therefore gets the wording from
            ' the base VelrevanLocalizer.
            Return MyBase.GetLocalizedString(id)
        End Function
    End Class

End Namespace
