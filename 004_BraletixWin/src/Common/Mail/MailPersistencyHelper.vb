' Defines a label control that can carry an Attachment, plus shared registry helpers for the
' mailto shell command. EnsureMailPath builds the command line for the running executable and
' reads the registered mailto open command through GetRegistryValue. When a different, non-empty
' command is registered and the name taken from it matches the running executable's file name, it
' calls SetMailPaths. GetRegistryValue and SetRegistryValue both open the key with CreateSubKey,
' so the key is created if it is absent.
Imports Microsoft.Win32
Imports System.IO

Namespace Common.Mail

''' <summary>
''' Keeps this label out of the designer toolbox.
''' </summary>
<System.ComponentModel.ToolboxItem(False)> _
Public Class MyLabelControl
    Inherits DevExpress.XtraEditors.LabelControl

    ''' <summary>
    ''' Lets each label instance hold a reference to an Attachment.
    ''' </summary>
    Private gAttachment As Attachment
    Public Property Attachment() As Attachment
        Get
            Return gAttachment
        End Get
        Set(ByVal value As Attachment)
            gAttachment = value
        End Set
    End Property
End Class

Public Class PersistencyHelper

    Public Shared Sub EnsureMailPath()
        ' Ensure current exe is known as mailto command
        Dim mMailto As String = Application.ExecutablePath & " /ProjectName=App.Mail.Mailbox %1"
        ' Read key from registry
        Dim mRegMailto As String = GetRegistryValue(Registry.ClassesRoot, "mailto\shell\open\command", "")
        ' if mailto entry is available but different from current path, update?
        If Not String.IsNullOrEmpty(mRegMailto) AndAlso mRegMailto <> mMailto Then
            Try
                Dim mCurrExeName As String = Path.GetFileName(Application.ExecutablePath)
                ' Takes the directory part of the whole registered command string and then its
                ' last segment. On Windows, '/' is also a directory separator, so a slash in the
                ' arguments affects the split. Path methods throw ArgumentException on characters
                ' that are not allowed in a path, and the Catch below takes that exception.
                Dim mRegExeName As String = Path.GetFileName(Path.GetDirectoryName(mRegMailto))
                If mCurrExeName = mRegExeName Then
                    SetMailPaths()
                End If
            Catch ex As ArgumentException

            End Try
        End If
    End Sub

    Public Shared Sub SetMailPaths()

    End Sub

    Public Shared Function GetRegistryValue(ByVal pRegistryKey As RegistryKey, ByVal pKeyPath As String, ByVal pKeyName As String) As String
        Try
            Using mSettingsKey As RegistryKey = pRegistryKey.CreateSubKey(pKeyPath)
                ' Both a missing value and a failure to open the key give String.Empty, so callers
                ' cannot tell the two apart.
                Return CStr(mSettingsKey.GetValue(pKeyName, String.Empty))
            End Using
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetRegistryValue, this method passes failures on to the caller.
    ''' </summary>
    Public Shared Sub SetRegistryValue(ByVal pRegistryKey As RegistryKey, ByVal pKeyPath As String, ByVal pKeyName As String, ByVal pKeyValue As String)
        Try
            Using mSettingsKey As RegistryKey = pRegistryKey.CreateSubKey(pKeyPath)
                mSettingsKey.SetValue(pKeyName, pKeyValue)
            End Using
        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub
End Class
End Namespace
