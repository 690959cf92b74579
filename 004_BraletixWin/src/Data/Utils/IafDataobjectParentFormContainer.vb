' Contract for an object that exposes a settable parent Windows Forms form.
Imports System

Namespace Data.Utils

  Public Interface IafDataobjectParentFormContainer
    Property Parent() As System.Windows.Forms.Form
  End Interface

End Namespace
