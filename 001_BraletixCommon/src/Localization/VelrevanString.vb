Namespace Localization
    ''' <summary>
    ''' Keys for VelrevanLocalizer.GetLocalizedString; a key with no case there is returned as its
    ''' own member name.
    ''' </summary>
    Public Enum VelrevanString
        afVelrevanException_ColumnNULLValueException
        afVelrevanException_RecordAlreadyExists
        afFileStoreLayer_FileNotFound
        afFileStoreLayer_Sizeof
    End Enum
End Namespace
