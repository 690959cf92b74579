' Three named failure categories as an enum, carrying no data or behavior.
Imports System.Security

Public Enum ExceptionType
  GroupDownloadFailed
  NotPublished
  ResolveFailed
End Enum
