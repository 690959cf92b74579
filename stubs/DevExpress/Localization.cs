// Stands in for DevExpress WinForms (the localizer bases of XtraEditors, XtraGrid, XtraBars,
// XtraLayout, XtraPivotGrid and XtraTreeList): a localizer gives the text of a string id; the
// project's localizers derive from these and override GetLocalizedString.
using DevExpress.Utils.Localization;

namespace DevExpress.Utils.Localization
{
    public abstract class XtraLocalizer<T> where T : struct
    {
        public virtual string Language { get { return "English"; } }
        public virtual string GetLocalizedString(T id) { return DefaultText.Of(id.ToString()); }
    }
}

namespace DevExpress.XtraEditors.Controls
{
    public enum StringId { CalcButtonBack, CalcButtonC, CalcButtonCE, CalcButtonMC, CalcButtonMR, CalcButtonMS, CalcButtonMx, CalcButtonSqrt, CalcError, Cancel, CaptionError, CheckChecked, CheckIndeterminate, CheckUnchecked, ColorTabCustom, ColorTabSystem, ColorTabWeb, ContainerAccessibleEditName, DataEmpty, DateEditClear, DateEditToday, FilterClauseAnyOf, FilterClauseBeginsWith, FilterClauseBetween, FilterClauseBetweenAnd, FilterClauseContains, FilterClauseDoesNotEqual, FilterClauseEndsWith, FilterClauseEquals, FilterClauseGreater, FilterClauseGreaterOrEqual, FilterClauseIsNotNull, FilterClauseIsNull, FilterClauseLess, FilterClauseLessOrEqual, FilterClauseLike, FilterClauseNoneOf, FilterClauseNotBetween, FilterClauseNotContains, FilterClauseNotLike, FilterCriteriaToStringBetween, FilterCriteriaToStringBinaryOperatorBitwiseAnd, FilterCriteriaToStringBinaryOperatorBitwiseOr, FilterCriteriaToStringBinaryOperatorBitwiseXor, FilterCriteriaToStringBinaryOperatorDivide, FilterCriteriaToStringBinaryOperatorEqual, FilterCriteriaToStringBinaryOperatorGreater, FilterCriteriaToStringBinaryOperatorGreaterOrEqual, FilterCriteriaToStringBinaryOperatorLess, FilterCriteriaToStringBinaryOperatorLessOrEqual, FilterCriteriaToStringBinaryOperatorLike, FilterCriteriaToStringBinaryOperatorMinus, FilterCriteriaToStringBinaryOperatorModulo, FilterCriteriaToStringBinaryOperatorMultiply, FilterCriteriaToStringBinaryOperatorNotEqual, FilterCriteriaToStringBinaryOperatorPlus, FilterCriteriaToStringFunctionIif, FilterCriteriaToStringFunctionIsNull, FilterCriteriaToStringFunctionLen, FilterCriteriaToStringFunctionLower, FilterCriteriaToStringFunctionNone, FilterCriteriaToStringFunctionSubstring, FilterCriteriaToStringFunctionTrim, FilterCriteriaToStringFunctionUpper, FilterCriteriaToStringGroupOperatorAnd, FilterCriteriaToStringGroupOperatorOr, FilterCriteriaToStringIn, FilterCriteriaToStringIsNotNull, FilterCriteriaToStringNotLike, FilterCriteriaToStringUnaryOperatorBitwiseNot, FilterCriteriaToStringUnaryOperatorIsNull, FilterCriteriaToStringUnaryOperatorMinus, FilterCriteriaToStringUnaryOperatorNot, FilterCriteriaToStringUnaryOperatorPlus, FilterEmptyEnter, FilterEmptyValue, FilterGroupAnd, FilterGroupNotAnd, FilterGroupNotOr, FilterGroupOr, FilterMenuClearAll, FilterMenuConditionAdd, FilterMenuGroupAdd, FilterMenuRowRemove, FilterShowAll, FilterToolTipElementAdd, FilterToolTipKeysAdd, FilterToolTipKeysRemove, FilterToolTipNodeAction, FilterToolTipNodeAdd, FilterToolTipNodeRemove, FilterToolTipValueType, ImagePopupEmpty, ImagePopupPicture, InvalidValueText, LookUpColumnDefaultName, LookUpEditValueIsNull, LookUpInvalidEditValueType, MaskBoxValidateError, NavigatorAppendButtonHint, NavigatorCancelEditButtonHint, NavigatorEditButtonHint, NavigatorEndEditButtonHint, NavigatorFirstButtonHint, NavigatorLastButtonHint, NavigatorNextButtonHint, NavigatorPreviousButtonHint, NavigatorRemoveButtonHint, NavigatorTextStringFormat, None, NotValidArrayLength, OK, PictureEditCopyImageError, PictureEditMenuCopy, PictureEditMenuCut, PictureEditMenuDelete, PictureEditMenuLoad, PictureEditMenuPaste, PictureEditMenuSave, PictureEditOpenFileError, PictureEditOpenFileErrorCaption, PictureEditOpenFileFilter, PictureEditOpenFileTitle, PictureEditSaveFileFilter, PictureEditSaveFileTitle, TabHeaderButtonClose, TabHeaderButtonNext, TabHeaderButtonPrev, TextEditMenuCopy, TextEditMenuCut, TextEditMenuDelete, TextEditMenuPaste, TextEditMenuSelectAll, TextEditMenuUndo, UnknownPictureFormat, XtraMessageBoxAbortButtonText, XtraMessageBoxCancelButtonText, XtraMessageBoxIgnoreButtonText, XtraMessageBoxNoButtonText, XtraMessageBoxOkButtonText, XtraMessageBoxRetryButtonText, XtraMessageBoxYesButtonText }
}

namespace DevExpress.XtraGrid.Localization
{
    /// <summary>
    /// The grid ids here are only a handful of the library's much longer GridStringId, so their
    /// numeric values differ from DevExpress's, and code that stores or compares them as numbers
    /// gets other values than it would with the library.
    /// </summary>
    public enum GridStringId { ColumnViewExceptionMessage, MenuColumnAutoFilterRowShow, MenuColumnAutoFilterRowHide, MenuColumnClearSorting, MenuColumnFilterEditor, MenuColumnSortAscending, MenuColumnSortDescending, MenuColumnGroup, MenuColumnUnGroup }
    public class GridLocalizer : XtraLocalizer<GridStringId>
    {
        static GridLocalizer active = new GridLocalizer();
        public static GridLocalizer Active { get { return active; } set { active = value ?? new GridLocalizer(); } }
        public override string GetLocalizedString(GridStringId id)
        {
            if (id == GridStringId.ColumnViewExceptionMessage) return " Do you want to correct the value?";
            return base.GetLocalizedString(id);
        }
    }
}

namespace DevExpress.XtraBars.Localization
{
    public enum BarString { None, CustomizeButton, ResetBar }
    public class BarLocalizer : XtraLocalizer<BarString>
    {
        static BarLocalizer active = new BarLocalizer();
        public static BarLocalizer Active { get { return active; } set { active = value ?? new BarLocalizer(); } }
    }
}

namespace DevExpress.XtraLayout.Localization
{
    public enum LayoutStringId { None, CustomizationFormText }
    public class LayoutLocalizer : XtraLocalizer<LayoutStringId>
    {
        static LayoutLocalizer active = new LayoutLocalizer();
        public static LayoutLocalizer Active { get { return active; } set { active = value ?? new LayoutLocalizer(); } }
    }
}

namespace DevExpress.XtraPivotGrid.Localization
{
    public enum PivotGridStringId { None, GrandTotal }
    public class PivotGridLocalizer : XtraLocalizer<PivotGridStringId>
    {
        static PivotGridLocalizer active = new PivotGridLocalizer();
        public static PivotGridLocalizer Active { get { return active; } set { active = value ?? new PivotGridLocalizer(); } }
    }
}

namespace DevExpress.XtraTreeList.Localization
{
    public enum TreeListStringId { None, MenuColumnSortAscending }
    public class TreeListLocalizer : XtraLocalizer<TreeListStringId>
    {
        static TreeListLocalizer active = new TreeListLocalizer();
        public static TreeListLocalizer Active { get { return active; } set { active = value ?? new TreeListLocalizer(); } }
    }
}
