Imports System.Text.RegularExpressions

''' <summary>
''' Rejects criteria text that contains statement separators, comment markers, listed SQL keywords
''' or calls to listed functions. Validate copies the text into gCriteria, and ReplaceStrings then
''' collapses each closed quoted literal to '' so that words inside literals cannot trip the check.
''' Finally, one case-insensitive regex, compiled once by the shared constructor, is tested against
''' what remains, and any match throws ArgumentException. Because the criteria lives in an instance
''' field, ReplaceStrings only works after Validate has set it.
''' </summary>
Public Class SimpleCriteriaValidator

#Region "Declarations section"
  ' --- Holds the criteria --- '
  Private gCriteria As String

  ' --- Holds the regular expressions for black listing --- '
  Private Shared gFilterRegexBase As Object = ";|--|/\*|\*/|[^\w](?:GO|EXISTS|SELECT|INSERT|UPDATE|DELETE|MERGE|DROP|ALTER|CREATE|TRUNCATE|EXEC|EXECUTE|GRANT|REVOKE|DENY|DECLARE|SHUTDOWN|KILL|BACKUP|RESTORE|BULK|DBCC|WAITFOR)(?:[^\w]+|$)|(?:{0})(?:\s*\()"
  Private Shared gFilterRegex As Regex

  ' --- List of black listed SQL functions --- '
  Private Shared gBadFunctions() As String = New String() {"APP_NAME", "COALESCE", "COLLATIONPROPERTY", "COLUMNS_UPDATED", _
              "CURRENT_TIMESTAMP", "CURRENT_USER", "DATALENGTH", "@@ERROR", "ERROR_LINE", _
              "ERROR_MESSAGE", "ERROR_NUMBER", "ERROR_PROCEDURE", "ERROR_SEVERITY", _
              "ERROR_STATE", "fn_helpcollations", "fn_servershareddrives", "fn_virtualfilestats", _
              "FORMATMESSAGE", "GETANSINULL", "HOST_ID", "HOST_NAME", "IDENT_CURRENT", _
              "IDENT_INCR", "IDENT_SEED", "@@IDENTITY", "IDENTITY", "NEWID", "NULLIF", _
              "PARSENAME", "ORIGINAL_LOGIN", "@@ROWCOUNT", "ROWCOUNT_BIG", "SCOPE_IDENTITY", _
              "SERVERPROPERTY", "SESSIONPROPERTY", "SESSION_USER", "STATS_DATE", "sys.dm_db_index_physical_stats", _
              "SYSTEM_USER", "@@TRANCOUNT", "UPDATE", "USER_NAME", "XACT_STATE", "@@DATEFIRST", _
              "@@DBTS", "@@LANGID", "@@LANGUAGE", "@@LOCK_TIMEOUT", "@@MAX_CONNECTIONS", _
              "@@MAX_PRECISION", "@@NESTLEVEL", "EncryptByKey", "DecryptByKey", _
              "EncryptByPassPhrase", "DecryptByPassPhrase", "Key_ID", "Key_GUID", _
              "EncryptByAsmKey", "DecryptByAsmKey", "EncryptByCert", "DecryptByCert", _
              "Cert_ID", "AsymKey_ID", "CertProperty", "SignByAsymKey", "VerifySignedByAsmKey", _
              "SignByCert", "VerifySignedByCert", "DecryptByKeyAutoCert", "@@CURSOR_ROWS", _
              "CURSOR_STATUS", "@@FETCH_STATUS", "@@PROCID", "asymkeyproperty", _
              "ASSEMBLYPROPERTY", "COL_LENGTH", "COL_NAME", "COLUMNPROPERTY", _
              "DATABASE_PRINCIPAL_ID", "DATABASEPROPERTY", "DATABASEPROPERTYEX", _
              "DB_ID", "DB_NAME", "FILE_ID", "FILE_IDEX", "FILE_NAME", _
              "FILEGROUP_ID", "FILEGROUP_NAME", "FILEGROUPPROPERTY", "FILEPROPERTY", _
              "fn_listextendedproperty", "FULLTEXTCATALOGPROPERTY", "FULLTEXTSERVICEPROPERTY", _
              "INDEX_COL", "INDEXKEY_PROPERTY", "INDEXPROPERTY", "KEY_NAME", _
              "OBJECT_DEFINITION", "OBJECT_ID", "OBJECT_NAME", "OBJECT_SCHEMA_NAME", _
              "OBJECTPROPERTY", "OBJECTPROPERTYEX", "SCHEMA_ID", "SCHEMA_NAME", _
              "SQL_VARIANT_PROPERTY", "symkeyproperty", "TYPE_ID", "TYPE_NAME", _
              "TYPEPROPERTY", "PUBLISHINGSERVERNAME", "CONTAINSTABLE", "FREETEXTTABLE", _
              "OPENDATASOURCE", "OPENQUERY", "OPENROWSET", "OPENXML", "fn_builtin_permissions", _
              "fn_my_permissions", "HAS_PERMS_BY_NAME", "IS_MEMBER", "IS_SRVROLEMEMBER", _
              "ORIGINAL_LOGIN", "PERMISSIONS", "PWDCOMPARE", "PWDENCRYPT", "SETUSER", "SUSER_ID", _
              "SYSTEM_USER", "SUSER_NAME", "USER_ID", "USER_NAME", "@@CONNECTIONS", _
              "@@CPU_BUSY", "fn_virtualfilestats", "@@IDLE", "@@IO_BUSY", "@@PACKET_ERRORS", _
              "@@PACK_RECEIVED", "@@PACK_SENT", "@@TIMETICKS", "@@TOTAL_ERRORS", _
              "@@TOTAL_READ", "@@TOTAL_WRITE"}
#End Region

#Region "Constructor section"
  ' --- Compiles the black listing expression --- '
  Shared Sub New()
    Dim lExpression As New System.Text.StringBuilder
    Dim lFunction As String

    ' Joins the names into one alternation, e.g. {"A","B"} gives "A|B|" before the trailing pipe
    ' is removed; repeated names only add redundant alternatives.
    For Each lFunction In gBadFunctions
      lExpression.AppendFormat("{0}|", lFunction)
    Next
    lExpression.Remove(lExpression.Length - 1, 1) ' Remove last "|"

    ' The alternation fills the {0} slot of the base pattern; IgnoreCase lets lowercase entries
    ' such as fn_helpcollations match in any casing.
    gFilterRegex = New Regex(String.Format(gFilterRegexBase, lExpression.ToString), _
        RegexOptions.IgnoreCase)
  End Sub
#End Region

#Region "Public interface section"
  ' --- Validates whether the passed criteria is okay --- '
  Public Sub Validate(ByVal pCriteria As String)
    gCriteria = pCriteria
    ' Literals are blanked first, so a value like 'DROP me' does not cause a rejection; a Nothing
    ' criteria fails inside ReplaceStrings with NullReferenceException.
    ReplaceStrings()

    If gFilterRegex.IsMatch(gCriteria) Then _
      Throw New ArgumentException("Invalid criteria", "criteria")
  End Sub
#End Region

#Region "Protected section"
  ' --- Replaces all string constants '...' with an empty constant '' --- '
  Protected Sub ReplaceStrings()
    Dim r As Integer = 0  ' Holds the start index of the constant
    Dim r2 As Integer  ' Holds the ending index of the constant

    ' --- Replace all '...' with '' --- '
    Do
      ' --- Search for the opening quote --- '
      r = gCriteria.IndexOf("'"c, r)
      If r = -1 Then Exit Sub
      ' Starting one before the opening quote makes the first closing search begin right after it,
      ' at r+1.
      r2 = r - 1

      ' A doubled quote is an escaped quote inside the literal, so the search jumps two characters
      ' past it and continues. Example: in "x='it''s'" the opening quote is at 2; the search finds
      ' 5, which begins '', so it resumes at 7 and stops at 8.
      Do
        ' --- Search for the closing quote --- '
        r2 = gCriteria.IndexOf("'"c, r2 + 2)
      Loop While (r2 <> -1) AndAlso _
          (r2 < gCriteria.Length) AndAlso _
          (r2 = gCriteria.IndexOf("''", r2))  ' Searches for '' in the string
      ' An unclosed literal stops the scan and leaves the rest of the text unchanged, so the regex
      ' still sees it.
      If r2 = -1 Then Exit Sub

      ' --- Replace the constant --- '
      gCriteria = gCriteria.Remove(r, r2 - r + 1).Insert(r, "''")  ' Replaces '...' with ''

      ' Continues after the inserted pair so it is not read again as a new literal; in the example
      ' the text becomes "x=''" and r moves to 4, ending the loop.
      r = r + 2

    Loop While r < gCriteria.Length
  End Sub
#End Region

End Class  ' SimpleCriteriaValidator
