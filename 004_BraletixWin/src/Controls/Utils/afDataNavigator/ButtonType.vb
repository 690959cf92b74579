' Names the eight data navigator buttons, valued 0 to 7 in order, covering appending, editing,
' removing, reloading, sorting, filtering and record limits.
Imports NSC=Braletix.Win
Imports NSCC=Braletix.Common
Imports NSL=Braletix.Win.Localization
Imports NSU=Braletix.Win.Classes
Imports E=System.Enum

Namespace Controls.Utils.afDataNavigator

  Public Enum ButtonType As Integer
     Append
     EndEdit
     Remove
     Reload
     SetSortOrder
     EditFilter
     SetMaxRecords
     RemoveFilter
  End Enum

End Namespace
