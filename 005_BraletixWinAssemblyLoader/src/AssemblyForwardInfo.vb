''' <summary>
''' Plain pair of two assembly name strings, old and new; no behavior.
''' </summary>
Public Structure AssemblyForwardInfo
  Public OldAssembly As String
  Public NewAssembly As String
End Structure
