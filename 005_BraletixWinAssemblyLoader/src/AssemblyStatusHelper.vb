Imports System.Resources

''' <summary>
''' AssemblyStatus helper 
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class AssemblyStatusHelper
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, so it is used only through
    ''' its shared functions.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns AssemblyStatus from String
    ''' </summary>
    ''' <param name="Status"></param>
    ''' <remarks></remarks>
    Public Shared Function GetStatusFromString(ByVal Status As String) As AssemblyStatus
        Dim result As AssemblyStatus
        ' Any string other than "Development" or "Test", including Nothing or an empty string,
        ' falls through to Production.
        Select Case Status
            Case "Development"
                result = AssemblyStatus.Development
            Case "Test"
                result = AssemblyStatus.Test
            Case Else
                result = AssemblyStatus.Production
        End Select

        Return result
    End Function
    ''' <summary>
    ''' Returns String from AssemblyStatus
    ''' </summary>
    ''' <param name="Status"></param>
    ''' <remarks></remarks>
    Public Shared Function GetStatusAsString(ByVal Status As AssemblyStatus) As String
        Dim result As String
        ' Any enum value other than Development or Test, even an undefined number, becomes
        ' "Production". Passing that text back through GetStatusFromString therefore returns
        ' Production.
        Select Case Status
            Case AssemblyStatus.Development
                result = "Development"
            Case AssemblyStatus.Test
                result = "Test"
            Case Else
                result = "Production"
        End Select

        Return result
    End Function


End Class
