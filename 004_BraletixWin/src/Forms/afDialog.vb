Imports System.ComponentModel

Namespace Forms
    ''' <summary>
    ''' Base of the library's dialogs: an XtraForm; a BarManager for its menus is made on first use.
    ''' </summary>
    Public Class afDialog
        Inherits DevExpress.XtraEditors.XtraForm

        ''' <summary>
        ''' Stays Nothing until BarManager is first read or set, so a dialog without menus never
        ''' creates one.
        ''' </summary>
        Private gBarManager As DevExpress.XtraBars.BarManager

        Public Sub New()
            MyBase.New()
        End Sub

        <Browsable(False)> Public Property BarManager() As DevExpress.XtraBars.BarManager
            Get
                If gBarManager Is Nothing Then
                    gBarManager = New DevExpress.XtraBars.BarManager
                    gBarManager.Form = Me
                End If
                Return gBarManager
            End Get
            Set(ByVal value As DevExpress.XtraBars.BarManager)
                ' The setter stores the manager as given. Dispose later disposes only the one held
                ' at that time.
                gBarManager = value
            End Set
        End Property

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The held manager is disposed only when disposing is true, and before the form's own
            ' disposal.
            If disposing AndAlso gBarManager IsNot Nothing Then gBarManager.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
