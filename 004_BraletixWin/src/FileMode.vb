''' <summary>
''' Direction of a file transfer: Upload is 0 and Download is 1.
''' </summary>
Public Enum FileMode As Integer
  Upload
  Download
End Enum
