' Three filter behaviours for a banded grid column, valued 0 to 2 by order.
Namespace Controls.Utils.afBandedGrid

  Public Enum afBandedGridColumnFilterBehaviour As Integer
    [Contains]
    [Equals]
    [StartsWith]
  End Enum

End Namespace
