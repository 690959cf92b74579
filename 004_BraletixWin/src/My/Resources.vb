Namespace My.Resources

    ''' <summary>
    ''' The strings of Braletix.Win (My\Resources.resx) and its images. The images are not in the
    ''' repository: each is a blank 16x16 placeholder made when it is read.
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' Built on the first use of ResourceManager and reused for every later lookup.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager
        ''' <summary>
        ''' Nothing until Culture is set; ResourceManager then looks up with the current UI culture.
        ''' </summary>
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    ' The base name must match the resources embedded in this assembly, or lookups
                    ' throw MissingManifestResourceException.
                    resourceMan = New Global.System.Resources.ResourceManager("Braletix.Win.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' Setting Culture changes every later string lookup in this module; the images ignore it.
        ''' </summary>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        ''' The new 16x16 bitmap starts fully transparent. Its HICON is made before the Using block
        ''' disposes the bitmap, and the Icon only wraps that handle.
        ''' </summary>
        Private Function BlankIcon() As Icon
            Using lImage As New Bitmap(16, 16)
                Return Icon.FromHandle(lImage.GetHicon)
            End Using
        End Function

        ''' <summary>
        ''' Each string property looks up the entry of its own name with the chosen culture. A name
        ''' absent from the resources gives Nothing.
        ''' </summary>
        Friend ReadOnly Property G_Error() As String
            Get
                Return ResourceManager.GetString("G_Error", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' The lookup falls back from the chosen culture through its parent cultures to the neutral
        ''' resources.
        ''' </summary>
        Friend ReadOnly Property G_Warning() As String
            Get
                Return ResourceManager.GetString("G_Warning", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property G_None() As String
            Get
                Return ResourceManager.GetString("G_None", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nothing is cached per property: every read goes back to the ResourceManager, so a
        ''' culture change shows at the next read.
        ''' </summary>
        Friend ReadOnly Property FH_BoundSource1() As String
            Get
                Return ResourceManager.GetString("FH_BoundSource1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_BoundSource2() As String
            Get
                Return ResourceManager.GetString("FH_BoundSource2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_CouldNotCreate() As String
            Get
                Return ResourceManager.GetString("FH_CouldNotCreate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_FileCheckIn() As String
            Get
                Return ResourceManager.GetString("FH_FileCheckIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_FileCheckedOut() As String
            Get
                Return ResourceManager.GetString("FH_FileCheckedOut", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_FileNewer() As String
            Get
                Return ResourceManager.GetString("FH_FileNewer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_FileOpened1() As String
            Get
                Return ResourceManager.GetString("FH_FileOpened1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_FileOpened2() As String
            Get
                Return ResourceManager.GetString("FH_FileOpened2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_FileSame() As String
            Get
                Return ResourceManager.GetString("FH_FileSame", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FH_UploadDisabled() As String
            Get
                Return ResourceManager.GetString("FH_UploadDisabled", resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Each icon property returns a new blank Icon on every read, so two reads of _0067 give
        ''' two distinct objects, each owned by the caller.
        ''' </summary>
        Friend ReadOnly Property _0067() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _0068() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _0072() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _0110() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _0381() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _0461() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _0630() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _1162() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _1227() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        Friend ReadOnly Property _1735() As Icon
            Get
                Return BlankIcon()
            End Get
        End Property

        ''' <summary>
        ''' The bitmap properties likewise make a new transparent 16x16 Bitmap on each read rather
        ''' than loading it from the resources.
        ''' </summary>
        Friend ReadOnly Property Column_select() As Bitmap
            Get
                Return New Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property printpreview() As Bitmap
            Get
                Return New Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property view_gridlines_refresh_16() As Bitmap
            Get
                Return New Bitmap(16, 16)
            End Get
        End Property

        ''' <summary>
        ''' None of these images is shared, so a caller that keeps one for a control disposes it
        ''' along with that control.
        ''' </summary>
        Friend ReadOnly Property RemoveFilter2() As Bitmap
            Get
                Return New Bitmap(16, 16)
            End Get
        End Property

    End Module
End Namespace
