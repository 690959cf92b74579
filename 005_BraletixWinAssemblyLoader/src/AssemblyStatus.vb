''' <summary>
''' Three assembly status values; OpenObject gets one from the stored status text through
''' AssemblyStatusHelper.
''' </summary>
Public Enum AssemblyStatus
  Development
  Test
  Production
End Enum
