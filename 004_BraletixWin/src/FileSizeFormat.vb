' Formats numbers as human-readable byte sizes when it is used as a format provider with the
' FileSize specifier. Any other specifier returns the argument's text unchanged.
Imports System.IO
Imports Braletix.Com.FileTransfer

''' <summary>
''' Formats provider for human-readable binary file sizes. 
''' </summary>
''' <remarks>
''' Implemented 'FileSize' format specifier.
''' </remarks>
Public Class FileSizeFormat
    Implements IFormatProvider, ICustomFormatter

    Public Function GetFormat(ByVal pType As System.Type) As Object Implements System.IFormatProvider.GetFormat
        ' Returns itself for any requested type, so String.Format uses this object as the custom
        ' formatter.
        Return Me
    End Function

    Public Function Format(ByVal pFormatString As String, ByVal arg As Object, ByVal pFormatProvider As System.IFormatProvider) As String Implements System.ICustomFormatter.Format
        Dim src As String = arg.ToString

        If pFormatString = "FileSize" Then
            Dim mArg As Single = Convert.ToSingle(src)
            Dim suffix As String = "KMGTP"
            ' Counts the divisions by 1024. A value of -1 means there was no division and maps to
            ' plain bytes, and 0 maps to K.
            Dim i As SByte = -1

            ' The comparison is strictly greater: 1024 stays as 1024 B, while 1536 divides once to
            ' 1.5 with i = 0 and prints as 1.50 KB under a two-decimal n format.
            While mArg > 1024
                mArg = mArg / 1024
                i += 1
            End While

            If i = -1 Then
                Return String.Format("{0} B", mArg)
            End If
            Return String.Format("{0:n} {1}B", mArg, suffix.Chars(i))
        End If
        Return src
    End Function
End Class
