Namespace Controls

    Partial Class afGrid

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            Me.afGridBarManager.CloseMenus()
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
            Me.afGridImageList1 = New System.Windows.Forms.ImageList(Me.components)
            CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'GridView1
            '
            Me.GridView1.GridControl = Me
            Me.GridView1.Name = "GridView1"
            '
            'afGridImageList1
            '
            Me.afGridImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
            Me.afGridImageList1.ImageSize = New System.Drawing.Size(16, 16)
            Me.afGridImageList1.TransparentColor = System.Drawing.Color.Transparent
            '
            'afGrid
            '
            Me.MainView = Me.GridView1
            Me.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
            CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
        Friend WithEvents afGridImageList1 As System.Windows.Forms.ImageList

    End Class
End Namespace
