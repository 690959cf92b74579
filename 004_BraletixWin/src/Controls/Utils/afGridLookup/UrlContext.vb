' Context flags, each member its own bit, so several combine with Or; None is zero.
Namespace Controls.Utils.afGridLookup

  <Flags()> _
   Public Enum UrlContext As Integer
     None = 0
     Unloading = 1
     UserInited = 2
     UserFirstInited = 4
     OverrideKey = 8
     ShowHelp = 16
     HtmlDialog = 32
     FromProxy = 64
  End Enum

End Namespace
