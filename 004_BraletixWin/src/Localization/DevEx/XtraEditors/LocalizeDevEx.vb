' Supplies Norwegian and Russian text for DevExpress WinForms controls by overriding each
' localizer's GetLocalizedString. Each override switches on the library's string identifier and
' returns a fixed literal for the ids it handles. Every other id goes to the base localizer, so
' ids without a case keep the base text. The classes hold no fields, so the result depends only on
' the id passed in. Classes share the names NorwegianLocalizer and RussianLocalizer across
' namespaces, so callers must qualify them by namespace. The layout, pivot grid, printing, report
' and tree list classes contain no cases yet and return exactly what their bases return.
Namespace Localization.DevEx.XtraEditors
    ''' <summary>
    ''' Norwegian text for the editor controls. The class derives from VelrevanLocalizer rather than
    ''' directly from a DevExpress localizer, so any id without a case below receives whatever
    ''' VelrevanLocalizer.GetLocalizedString gives for it.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits VelrevanLocalizer
        ''' <summary>
        ''' Resolves the id through one flat Select Case, and the first matching Case returns its
        ''' literal. A second Case for the same id would never be reached, so edit the existing one
        ''' instead of adding another. No culture lookup or formatting happens here, and the same id
        ''' always yields the same string.
        ''' </summary>
        Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraEditors.Controls.StringId) As String
            ' The Case order does not affect results for distinct ids, but grouping by control
            ' family keeps related captions together for maintenance.
            Select Case id
                ' None is answered here with an empty string instead of reaching the base class.
                Case DevExpress.XtraEditors.Controls.StringId.None
                    Return ""
                Case DevExpress.XtraEditors.Controls.StringId.CaptionError
                    Return "Feil"
                Case DevExpress.XtraEditors.Controls.StringId.InvalidValueText
                    Return "Ugyldig verdi"
                Case DevExpress.XtraEditors.Controls.StringId.CheckChecked
                    Return "Checked"
                Case DevExpress.XtraEditors.Controls.StringId.CheckUnchecked
                    Return "Unchecked"
                Case DevExpress.XtraEditors.Controls.StringId.CheckIndeterminate
                    Return "Ubestemmelig"
                ' Captions for the date editor's popup buttons.
                Case DevExpress.XtraEditors.Controls.StringId.DateEditToday
                    Return "I dag"
                Case DevExpress.XtraEditors.Controls.StringId.DateEditClear
                    Return "Tøm"
                ' OK and Cancel here are the generic dialog captions. The message box buttons
                ' further down have their own ids and are set separately.
                Case DevExpress.XtraEditors.Controls.StringId.OK
                    Return "OK"
                Case DevExpress.XtraEditors.Controls.StringId.Cancel
                    Return "Avbryt"
                ' Tooltip hints for the data navigator buttons, one per navigation or editing
                ' action.
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorFirstButtonHint
                    Return "Gå Til Første Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorPreviousButtonHint
                    Return "Gå Til Forrige Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorNextButtonHint
                    Return "Gå Til Neste Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorLastButtonHint
                    Return "Gå Til Siste Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorAppendButtonHint
                    Return "Legg Til Ny Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorRemoveButtonHint
                    Return "Slett Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorEditButtonHint
                    Return "Rediger Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorEndEditButtonHint
                    Return "Lagre Rad"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorCancelEditButtonHint
                    Return "Kanseller Redigering"
                ' Composite format string whose {0} and {1} placeholders are filled in by the
                ' caller. String.Format with 3 and 10 would give "Rad 3 av 10". The placeholders
                ' must stay, and their order is kept, when the wording changes.
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorTextStringFormat
                    Return "Rad {0} av {1}"
                ' Context menu items for the picture editor, without keyboard mnemonics, unlike
                ' the text editor menu below.
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditMenuCut
                    Return "Klipp ut"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditMenuCopy
                    Return "Kopier"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditMenuPaste
                    Return "Lim inn"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditMenuDelete
                    Return "Slett"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditMenuLoad
                    Return "Last"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditMenuSave
                    Return "Lagre"
                ' Standard file dialog filter: description and pattern alternate, separated by
                ' '|', and several patterns in one entry are joined by ';'. This string has six
                ' entries, so twelve segments and eleven bars. An odd number of bars is required,
                ' because a stray or missing '|' shifts every later pair.
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditOpenFileFilter
                    Return "Bitmap Filer (*.bmp)|*.bmp|Graphics Interchange Format (*.gif)|*.gif|JPEG File Interchange Format (*.jpg;*.jpeg)|*.jpg;*.jpeg|Ikon Filer (*.ico)|*.ico|Alle bilde filer |*.bmp;*.gif;*.jpg;*.jpeg;*.ico;*.png;*.tif|Alle filer |*.*"
                ' The save filter uses the same pairing rule with three entries: six segments and
                ' five bars.
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditSaveFileFilter
                    Return "Bitmap Filer (*.bmp)|*.bmp|Graphics Interchange Format (*.gif)|*.gif|JPEG File Interchange Format (*.jpg)|*.jpg"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditOpenFileTitle
                    Return "Åpne"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditSaveFileTitle
                    Return "Lagre Som"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditOpenFileError
                    Return "Feil bilde format"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditOpenFileErrorCaption
                    Return "Opne feil"
                Case DevExpress.XtraEditors.Controls.StringId.PictureEditCopyImageError
                    Return "Kan ikke kopiere bilde"
                ' Text shown for a lookup whose value is null. The square brackets are part of the
                ' returned text.
                Case DevExpress.XtraEditors.Controls.StringId.LookUpEditValueIsNull
                    Return "[Verdien er tom]"
                Case DevExpress.XtraEditors.Controls.StringId.LookUpInvalidEditValueType
                    Return "Ugyldig LookUpEdit verdi type."
                Case DevExpress.XtraEditors.Controls.StringId.LookUpColumnDefaultName
                    Return "Navn"
                ' Built by concatenation. The two vbCrLf after the question leave a blank line
                ' before the three answer lines, and a final vbCrLf ends the message. The lines
                ' name the Yes, No and Cancel choices, so they should stay consistent with the
                ' message box button captions below.
                Case DevExpress.XtraEditors.Controls.StringId.MaskBoxValidateError
                    Return "Den innskrevne verdien er ugyldig. Vil du rette den?" & vbCrLf & vbCrLf & "Ja - returner til editoren og rett opp verdien." & vbCrLf & "Nei - La verdien være som den er." & vbCrLf & "Avbryt - gå tilbake til forrige verdi." & vbCrLf
                Case DevExpress.XtraEditors.Controls.StringId.UnknownPictureFormat
                    Return "Ukjent bilde format"
                Case DevExpress.XtraEditors.Controls.StringId.DataEmpty
                    Return "Ingen bilde data"
                Case DevExpress.XtraEditors.Controls.StringId.NotValidArrayLength
                    Return "Ugyldig array lengde."
                ' Parenthesised placeholders that the image popup shows in place of content.
                Case DevExpress.XtraEditors.Controls.StringId.ImagePopupEmpty
                    Return "(Tom)"
                Case DevExpress.XtraEditors.Controls.StringId.ImagePopupPicture
                    Return "(Bilde)"
                ' Tab names in the colour picker.
                Case DevExpress.XtraEditors.Controls.StringId.ColorTabCustom
                    Return "Egendefinert"
                Case DevExpress.XtraEditors.Controls.StringId.ColorTabWeb
                    Return "Web"
                Case DevExpress.XtraEditors.Controls.StringId.ColorTabSystem
                    Return "System"
                ' Calculator captions are short symbols and are returned unchanged.
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonMC
                    Return "MC"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonMR
                    Return "MR"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonMS
                    Return "MS"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonMx
                    Return "M+"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonSqrt
                    Return "sqrt"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonBack
                    Return "Back"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonCE
                    Return "CE"
                Case DevExpress.XtraEditors.Controls.StringId.CalcButtonC
                    Return "C"
                ' Only the calculator error message is translated in this group.
                Case DevExpress.XtraEditors.Controls.StringId.CalcError
                    Return "Kalkulerings Feil"
                ' Tooltips and caption for the tab header scroll and close buttons.
                Case DevExpress.XtraEditors.Controls.StringId.TabHeaderButtonPrev
                    Return "Rull til venstre"
                Case DevExpress.XtraEditors.Controls.StringId.TabHeaderButtonNext
                    Return "Rull til høyre"
                Case DevExpress.XtraEditors.Controls.StringId.TabHeaderButtonClose
                    Return "Lukk"
                ' In WinForms captions, '&' marks the following letter as the Alt access key:
                ' "&Ja" underlines J and "&Prøv på ny" underlines P. Cancel and Abort both return
                ' "&Avbryt" and so share the access key A.
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxOkButtonText
                    Return "&OK"
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxCancelButtonText
                    Return "&Avbryt"
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxYesButtonText
                    Return "&Ja"
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxNoButtonText
                    Return "&Nei"
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxAbortButtonText
                    Return "&Avbryt"
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxRetryButtonText
                    Return "&Prøv på ny"
                Case DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxIgnoreButtonText
                    Return "&Ignorer"
                ' Text editor context menu entries follow the same '&' convention. In "Klipp &ut"
                ' the access key is u, not the first letter.
                Case DevExpress.XtraEditors.Controls.StringId.TextEditMenuUndo
                    Return "&Angre"
                Case DevExpress.XtraEditors.Controls.StringId.TextEditMenuCut
                    Return "Klipp &ut"
                Case DevExpress.XtraEditors.Controls.StringId.TextEditMenuCopy
                    Return "&Kopier"
                Case DevExpress.XtraEditors.Controls.StringId.TextEditMenuPaste
                    Return "&Lim inn"
                Case DevExpress.XtraEditors.Controls.StringId.TextEditMenuDelete
                    Return "&slett"
                Case DevExpress.XtraEditors.Controls.StringId.TextEditMenuSelectAll
                    Return "&Velg alle"
                ' Captions used by the filter editor's group nodes.
                Case DevExpress.XtraEditors.Controls.StringId.FilterShowAll
                    Return "(Vis alle)"
                Case DevExpress.XtraEditors.Controls.StringId.FilterGroupAnd
                    Return "Og"
                Case DevExpress.XtraEditors.Controls.StringId.FilterGroupNotAnd
                    Return "Ikke Og"
                Case DevExpress.XtraEditors.Controls.StringId.FilterGroupNotOr
                    Return "Ikke Eller"
                Case DevExpress.XtraEditors.Controls.StringId.FilterGroupOr
                    Return "Eller"
                ' Clause captions shown in the filter editor's operator list. BetweenAnd is the
                ' lowercase joining word placed between the two bounds of a Between clause.
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseAnyOf
                    Return "Er en av"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseBeginsWith
                    Return "Starter med"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseBetween
                    Return "er mellom"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseBetweenAnd
                    Return "og"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseContains
                    Return "Inneholder"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseEndsWith
                    Return "Slutter med"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseEquals
                    Return "er lik"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseGreater
                    Return "er større enn"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseGreaterOrEqual
                    Return "Er større enn eller lik"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseIsNotNull
                    Return "Er ikke tom"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseIsNull
                    Return "Er tom"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseLess
                    Return "Er midre enn"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseLessOrEqual
                    Return "Er mindre enn eller lik"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseLike
                    Return "Er like"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseNoneOf
                    Return "Er ingen av"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseNotBetween
                    Return "Er ikke mellom"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseNotContains
                    Return "Inneholder ikke"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseDoesNotEqual
                    Return "Er ikke lik"
                Case DevExpress.XtraEditors.Controls.StringId.FilterClauseNotLike
                    Return "Er ikke like"
                ' Angle-bracketed placeholders shown where a filter value has not been entered or
                ' is empty.
                Case DevExpress.XtraEditors.Controls.StringId.FilterEmptyEnter
                    Return "<skriv en verdi>"
                Case DevExpress.XtraEditors.Controls.StringId.FilterEmptyValue
                    Return "<tom>"
                ' Filter editor menu commands and node tooltips.
                Case DevExpress.XtraEditors.Controls.StringId.FilterMenuConditionAdd
                    Return "Ny Betingelse"
                Case DevExpress.XtraEditors.Controls.StringId.FilterMenuGroupAdd
                    Return "Ny Gruppe"
                Case DevExpress.XtraEditors.Controls.StringId.FilterMenuClearAll
                    Return "Tøm alt"
                Case DevExpress.XtraEditors.Controls.StringId.FilterMenuRowRemove
                    Return "Fjern Gruppe"
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipNodeAdd
                    Return "Legger til en ny betingelse i denne gruppen"
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipNodeRemove
                    Return "Fjerner denne betingelsen"
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipNodeAction
                    Return "Aksjoner"
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipValueType
                    Return "Sammenlign med verdi / et annet felts verdi"
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipElementAdd
                    Return "Legg til en ny i listen"
                ' These two key hints and the accessible name below are returned in English.
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipKeysAdd
                    Return "(Use the Insert or Add key)"
                Case DevExpress.XtraEditors.Controls.StringId.FilterToolTipKeysRemove
                    Return "(Use the Delete or Subtract key)"
                Case DevExpress.XtraEditors.Controls.StringId.ContainerAccessibleEditName
                    Return "Editing control"
                ' Tokens used when filter criteria are written out as text. They are returned as
                ' operator symbols and English keywords, for example NotEqual gives "<>" and
                ' BitwiseNot gives "~". Unary and binary minus both map to "-", and unary and
                ' binary plus both map to "+".
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringGroupOperatorAnd
                    Return "And"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringGroupOperatorOr
                    Return "Or"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringUnaryOperatorBitwiseNot
                    Return "~"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringUnaryOperatorIsNull
                    Return "Is Null"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringUnaryOperatorMinus
                    Return "-"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringUnaryOperatorNot
                    Return "Not"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringUnaryOperatorPlus
                    Return "+"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorBitwiseAnd
                    Return "&"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorBitwiseOr
                    Return "|"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorBitwiseXor
                    Return "^"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorDivide
                    Return "/"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorEqual
                    Return "="
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorGreater
                    Return ">"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorGreaterOrEqual
                    Return ">="
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorLess
                    Return "<"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorLessOrEqual
                    Return "<="
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorLike
                    Return "Like"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorMinus
                    Return "-"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorModulo
                    Return "%"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorMultiply
                    Return "*"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorNotEqual
                    Return "<>"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBinaryOperatorPlus
                    Return "+"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringBetween
                    Return "Between"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringIn
                    Return "In"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringIsNotNull
                    Return "Is Not Null"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringNotLike
                    Return "Not Like"
                ' Function names in written-out criteria, kept in their English form.
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionIif
                    Return "Iif"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionIsNull
                    Return "IsNull"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionLen
                    Return "Len"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionLower
                    Return "Lower"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionNone
                    Return "None"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionSubstring
                    Return "Substring"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionTrim
                    Return "Trim"
                Case DevExpress.XtraEditors.Controls.StringId.FilterCriteriaToStringFunctionUpper
                    Return "Upper"
                ' These four cases convert integer literals to StringId instead of naming members.
                ' Each one therefore matches whichever enum member has that underlying value in
                ' the referenced DevExpress assembly. If a literal equals a member already handled
                ' above, the earlier Case wins and this one never runs.
                Case CType(174, DevExpress.XtraEditors.Controls.StringId)
                    Return "Custom"
                Case CType(175, DevExpress.XtraEditors.Controls.StringId)
                    Return "Bruk"
                Case CType(176, DevExpress.XtraEditors.Controls.StringId)
                    Return "Forhåndsvis:"
                Case CType(177, DevExpress.XtraEditors.Controls.StringId)
                    Return "This control does not support transparent background colors"
                ' Any id without a case, including enum values added to the library later, falls
                ' through to VelrevanLocalizer.
                Case Else
                    Return MyBase.GetLocalizedString(id)
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Russian text for the editor controls, on the same VelrevanLocalizer base as the Norwegian
    ''' class above.
    ''' </summary>
    Public Class RussianLocalizer
        Inherits VelrevanLocalizer
        ''' <summary>
        ''' Overrides only eight navigator hints. Other navigator ids, such as the edit button hint
        ''' and the "row x of y" format, and all non-navigator ids come from the base class.
        ''' </summary>
        Public Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraEditors.Controls.StringId) As String
            Select Case id
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorFirstButtonHint
                    Return "Перейти на начальную запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorPreviousButtonHint
                    Return "Перейти на предыдущую запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorNextButtonHint
                    Return "Перейти на следующую запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorLastButtonHint
                    Return "Перейти на конечную запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorAppendButtonHint
                    Return "Новая запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorRemoveButtonHint
                    Return "Удалить запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorEndEditButtonHint
                    Return "Сохранить запись"
                Case DevExpress.XtraEditors.Controls.StringId.NavigatorCancelEditButtonHint
                    Return "Отменить"
                ' Every id without a case, including None, OK and Cancel, is answered by
                ' VelrevanLocalizer.
                Case Else
                    Return MyBase.GetLocalizedString(id)
            End Select

        End Function

    End Class
End Namespace

Namespace Localization.DevEx.XtraGrid
    ''' <summary>
    ''' Norwegian grid text. This class derives directly from the DevExpress GridLocalizer, so
    ''' unmatched ids get the library's own grid strings.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits DevExpress.XtraGrid.Localization.GridLocalizer

        ''' <summary>
        ''' Overloads Overrides replaces the base method that takes a GridStringId. Only
        ''' ColumnViewExceptionMessage is replaced, and every other grid id passes through.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraGrid.Localization.GridStringId) As String
            Select Case id
                ' A yes/no question, so the dialog that shows it must offer answers that fit this
                ' wording.
                Case DevExpress.XtraGrid.Localization.GridStringId.ColumnViewExceptionMessage
                    Return "Vil du redigere verdiene dine?"
                Case Else
                    Return MyBase.GetLocalizedString(id)
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Russian grid text, built the same way as the Norwegian grid class with one replaced id.
    ''' </summary>
    Public Class RussianLocalizer
        Inherits DevExpress.XtraGrid.Localization.GridLocalizer

        ''' <summary>
        ''' Returns the Russian question for ColumnViewExceptionMessage. All other grid ids fall
        ''' back to GridLocalizer.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraGrid.Localization.GridStringId) As String
            Select Case id
                Case DevExpress.XtraGrid.Localization.GridStringId.ColumnViewExceptionMessage
                    Return "Вы хотите изменить свои значения?"
                Case Else
                    Return MyBase.GetLocalizedString(id)
            End Select
        End Function
    End Class
End Namespace

Namespace Localization.DevEx.XtraLayout
    ''' <summary>
    ''' Norwegian layout control text, derived from LayoutLocalizer. There are no translations yet.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits DevExpress.XtraLayout.Localization.LayoutLocalizer
        ''' <summary>
        ''' The Select holds only an empty Case Else, so it does nothing for any id, and control
        ''' always reaches the Return below. To translate an id, add a Case with its own Return
        ''' above Case Else.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraLayout.Localization.LayoutStringId) As String
            Select Case id
                Case Else
            End Select

            ' The only exit from this method, so every layout id gets the base text unchanged.
            Return MyBase.GetLocalizedString(id)
        End Function

    End Class
End Namespace

Namespace Localization.DevEx.XtraPivotGrid
    ''' <summary>
    ''' Norwegian pivot grid text, derived from PivotGridLocalizer, with no ids overridden yet.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits DevExpress.XtraPivotGrid.Localization.PivotGridLocalizer

        ''' <summary>
        ''' Same empty-Select pattern as the layout class: each PivotGridStringId passes straight to
        ''' the base.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraPivotGrid.Localization.PivotGridStringId) As String
            Select Case id
                Case Else
            End Select

            ' Reached for every id, because the Select above returns nothing.
            Return MyBase.GetLocalizedString(id)
        End Function

    End Class
End Namespace

Namespace Localization.DevEx.XtraPrinting

    ''' <summary>
    ''' Norwegian print preview text, derived from PreviewLocalizer, with no translations yet.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits DevExpress.XtraPrinting.Localization.PreviewLocalizer
        ''' <summary>
        ''' The empty Select leaves every PreviewStringId to the base. A new Case here must return
        ''' its own value, or control will still fall through to the base call.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraPrinting.Localization.PreviewStringId) As String
            Select Case id
                Case Else
            End Select

            ' Unconditional fallback that produces this method's only result today.
            Return MyBase.GetLocalizedString(id)
        End Function

    End Class

End Namespace

Namespace Localization.DevEx.XtraReports
    ''' <summary>
    ''' Norwegian report text, derived from ReportLocalizer, with no ids replaced.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits DevExpress.XtraReports.Localization.ReportLocalizer
        ''' <summary>
        ''' Every ReportStringId goes through the empty Select and returns the base string.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraReports.Localization.ReportStringId) As String
            Select Case id
                Case Else
            End Select

            ' Single return point, so the method's output is the base text for every id.
            Return MyBase.GetLocalizedString(id)
        End Function

    End Class
End Namespace

Namespace Localization.DevEx.XtraTreeList

    ''' <summary>
    ''' Norwegian tree list text, derived from TreeListLocalizer, with no translations yet.
    ''' </summary>
    Public Class NorwegianLocalizer
        Inherits DevExpress.XtraTreeList.Localization.TreeListLocalizer
        ''' <summary>
        ''' Same empty-Select pattern: no TreeListStringId is intercepted, so adding one means
        ''' adding a Case that returns before Case Else.
        ''' </summary>
        Public Overloads Overrides Function GetLocalizedString(ByVal id As DevExpress.XtraTreeList.Localization.TreeListStringId) As String
            Select Case id
                Case Else
            End Select

            ' Fallback that currently supplies the result for every tree list id.
            Return MyBase.GetLocalizedString(id)
        End Function

    End Class

End Namespace
