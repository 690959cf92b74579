Namespace Localization
''' <summary>
''' English texts of the data layer. Assigning a subclass to Active switches every text at once.
''' </summary>
Public Class VelrevanLocalizer
    ''' <summary>
    ''' Stays Nothing until Active is first read or set; all localizer instances share it.
    ''' </summary>
    Private Shared gActive As VelrevanLocalizer
    Public Shared Property Active() As VelrevanLocalizer
        Get
            ' Created lazily, so the English texts apply until a subclass is assigned. Assigning
            ' Nothing makes the next read create a fresh English instance.
            If gActive Is Nothing Then
                gActive = New VelrevanLocalizer()
            End If
            Return gActive
        End Get
        Set(ByVal Value As VelrevanLocalizer)
            gActive = Value
        End Set
    End Property
    ''' <summary>Texts with {0} and {1} are String.Format templates.</summary>
    Public Overridable Function GetLocalizedString(ByVal id As VelrevanString) As String
        ' An id with no case here comes back as its enum member name, so a missing text shows the
        ' key instead of failing.
        Select Case id
            Case VelrevanString.afVelrevanException_ColumnNULLValueException : Return "The field '{0}' must have a value."
            Case VelrevanString.afVelrevanException_RecordAlreadyExists : Return "The record already exists."
            Case VelrevanString.afFileStoreLayer_FileNotFound : Return "The file '{0}' was not found."
            ' Two slots: for example, String.Format of this with 3 and 10 gives "3 of 10".
            Case VelrevanString.afFileStoreLayer_Sizeof : Return "{0} of {1}"
            Case Else : Return id.ToString()
        End Select
    End Function
End Class

''' <summary>
''' Overrides the same four ids in Norwegian. Any other id falls through to the English base, which
''' in turn returns the member name.
''' </summary>
Public Class NorwegianLocalizer
    Inherits VelrevanLocalizer
    Public Overrides Function GetLocalizedString(ByVal id As VelrevanString) As String
        Select Case id
            Case VelrevanString.afVelrevanException_ColumnNULLValueException : Return "Feltet '{0}' må ha en verdi."
            Case VelrevanString.afVelrevanException_RecordAlreadyExists : Return "Posten finnes allerede."
            Case VelrevanString.afFileStoreLayer_FileNotFound : Return "Finner ikke filen '{0}'."
            Case VelrevanString.afFileStoreLayer_Sizeof : Return "{0} av {1}"
            Case Else : Return MyBase.GetLocalizedString(id)
        End Select
    End Function
End Class

''' <summary>
''' Like NorwegianLocalizer, it replaces the four texts in Russian and defers every other id to
''' VelrevanLocalizer.
''' </summary>
Public Class RussianLocalizer
    Inherits VelrevanLocalizer
    Public Overrides Function GetLocalizedString(ByVal id As VelrevanString) As String
        Select Case id
            Case VelrevanString.afVelrevanException_ColumnNULLValueException : Return "Поле '{0}' должно быть заполнено."
            Case VelrevanString.afVelrevanException_RecordAlreadyExists : Return "Запись уже существует."
            Case VelrevanString.afFileStoreLayer_FileNotFound : Return "Файл '{0}' не найден."
            Case VelrevanString.afFileStoreLayer_Sizeof : Return "{0} из {1}"
            Case Else : Return MyBase.GetLocalizedString(id)
        End Select
    End Function
End Class
End Namespace
