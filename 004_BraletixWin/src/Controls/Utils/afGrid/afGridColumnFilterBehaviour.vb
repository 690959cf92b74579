' Three filter behaviours for a grid column, valued 0 to 2 by order.
Namespace Controls.Utils.afGrid

  Public Enum afGridColumnFilterBehaviour As Integer
    [Contains]
    [Equals]
    [StartsWith]
  End Enum

End Namespace
