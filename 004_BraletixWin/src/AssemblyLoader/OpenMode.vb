' Three ways of opening, valued 0, 1 and 2 by declaration order.
Namespace AssemblyLoader

  Public Enum OpenMode As Integer
     Dialog
     ModalDialog
     MDI
  End Enum

End Namespace
