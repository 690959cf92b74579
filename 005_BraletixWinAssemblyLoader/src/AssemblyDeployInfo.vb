''' <summary>
''' Plain pair of an assembly name and a group string; no behavior.
''' </summary>
Public Structure AssemblyDeployInfo
  Public Name As String
  Public [Group] As String

End Structure
