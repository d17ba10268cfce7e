' Stand-in for DevExpress (Utils, Skins, LookAndFeel, Data, Dialogs localization), built on
' System.Windows.Forms and the Svg package. Only the members WebAssetVault calls.

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum Trimming
        [Default]
        None
        Character
        Word
        EllipsisCharacter
        EllipsisWord
        EllipsisPath
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    Public Enum SvgImageColorizationMode
        [Default]
        None
        Full
        CommonPalette
    End Enum

    Public Class AppearanceOptions
        Friend Owner As AppearanceObject
        Private _useFont, _useForeColor, _useBackColor, _useTextOptions As Boolean
        Public Property UseFont As Boolean
            Get
                Return _useFont
            End Get
            Set(value As Boolean)
                _useFont = value : Owner?.OnChanged()
            End Set
        End Property
        Public Property UseForeColor As Boolean
            Get
                Return _useForeColor
            End Get
            Set(value As Boolean)
                _useForeColor = value : Owner?.OnChanged()
            End Set
        End Property
        Public Property UseBackColor As Boolean
            Get
                Return _useBackColor
            End Get
            Set(value As Boolean)
                _useBackColor = value : Owner?.OnChanged()
            End Set
        End Property
        Public Property UseTextOptions As Boolean
            Get
                Return _useTextOptions
            End Get
            Set(value As Boolean)
                _useTextOptions = value : Owner?.OnChanged()
            End Set
        End Property
    End Class

    Public Class TextOptions
        Friend Owner As AppearanceObject
        Private _hAlignment As HorzAlignment
        Private _trimming As Trimming
        Private _wordWrap As WordWrap
        Public Property HAlignment As HorzAlignment
            Get
                Return _hAlignment
            End Get
            Set(value As HorzAlignment)
                _hAlignment = value : Owner?.OnChanged()
            End Set
        End Property
        Public Property Trimming As Trimming
            Get
                Return _trimming
            End Get
            Set(value As Trimming)
                _trimming = value : Owner?.OnChanged()
            End Set
        End Property
        Public Property WordWrap As WordWrap
            Get
                Return _wordWrap
            End Get
            Set(value As WordWrap)
                _wordWrap = value : Owner?.OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>Font, colours and text options that reach the owning control through Changed.</summary>
    Public Class AppearanceObject
        Private _font As Font
        Private _foreColor As Color = Color.Empty
        Private _backColor As Color = Color.Empty
        Private _fontStyleDelta As FontStyle
        Public ReadOnly Property Options As New AppearanceOptions With {.Owner = Me}
        Public ReadOnly Property TextOptions As New TextOptions With {.Owner = Me}
        Public Event Changed As EventHandler

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value : OnChanged()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value : OnChanged()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value : OnChanged()
            End Set
        End Property
        ''' <summary>
        ''' ApplyTo never uses FontStyleDelta or the text options, so in this stub they only raise
        ''' Changed; in DevExpress FontStyleDelta adds its styles to the font the appearance uses.
        ''' </summary>
        Public Property FontStyleDelta As FontStyle
            Get
                Return _fontStyleDelta
            End Get
            Set(value As FontStyle)
                _fontStyleDelta = value : OnChanged()
            End Set
        End Property

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Copies the used settings onto a control.</summary>
        Friend Sub ApplyTo(target As Control)
            If Options.UseFont AndAlso _font IsNot Nothing Then target.Font = _font
            If Options.UseForeColor AndAlso Not _foreColor.IsEmpty Then target.ForeColor = _foreColor
            If Options.UseBackColor AndAlso Not _backColor.IsEmpty Then target.BackColor = _backColor
        End Sub

        Friend Function ContentAlignment() As ContentAlignment
            Select Case TextOptions.HAlignment
                Case HorzAlignment.Center : Return Global.System.Drawing.ContentAlignment.MiddleCenter
                Case HorzAlignment.Far : Return Global.System.Drawing.ContentAlignment.MiddleRight
                Case Else : Return Global.System.Drawing.ContentAlignment.MiddleLeft
            End Select
        End Function
    End Class

    ''' <summary>SVG images by index, drawn at ImageSize (tree icons).</summary>
    Public Class SvgImageCollection
        Inherits Component
        Implements ISupportInitialize

        Public Property ImageSize As Size = New Size(16, 16)
        Private ReadOnly Images As New List(Of Svg.SvgImage)

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Friend Event Changed As EventHandler

        Public Sub Add(image As Svg.SvgImage)
            Images.Add(image)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>An ImageList holding every image rendered at ImageSize.</summary>
        Friend Function ToImageList() As ImageList
            Dim list As New ImageList() With {.ImageSize = ImageSize, .ColorDepth = ColorDepth.Depth32Bit}
            For Each img In Images
                list.Images.Add(img.Render(ImageSize))
            Next
            Return list
        End Function
    End Class

    ''' <summary>Mouse arguments whose Handled flag tells a view to skip its own handling.</summary>
    Public Class DXMouseEventArgs
        Inherits MouseEventArgs

        Public Property Handled As Boolean

        Public Sub New(e As MouseEventArgs)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        End Sub

        Public Shared Function GetMouseArgs(e As MouseEventArgs) As DXMouseEventArgs
            Return If(TryCast(e, DXMouseEventArgs), New DXMouseEventArgs(e))
        End Function
    End Class
End Namespace

Namespace DevExpress.Utils.Drawing
    Public Enum ImageLayoutMode
        [Default]
        Stretch
        ZoomInside
        Squeeze
    End Enum
End Namespace

Namespace DevExpress.Utils.Svg
    ''' <summary>Holds SVG text and draws it with the Svg package.</summary>
    Public Class SvgImage
        Private ReadOnly _svgText As String

        Public Sub New(svgText As String)
            _svgText = svgText
        End Sub

        ''' <summary>A new bitmap of the given size; the caller owns it.</summary>
        Public Function Render(size As Size) As Bitmap
            Dim w = Math.Max(1, size.Width), h = Math.Max(1, size.Height)
            Try
                Dim doc = Global.Svg.SvgDocument.FromSvg(Of Global.Svg.SvgDocument)(_svgText)
                Return doc.Draw(w, h)
            Catch
                Return New Bitmap(w, h)
            End Try
        End Function
    End Class
End Namespace

Namespace DevExpress.Skins
    Public NotInheritable Class SkinManager
        ''' <summary>
        ''' EnableFormSkins and EnableMdiFormSkins only set these flags here, and nothing in this
        ''' stub reads them; in DevExpress they make forms draw skinned title bars and borders.
        ''' </summary>
        Public Shared Property FormSkinsEnabled As Boolean
        Public Shared Property MdiFormSkinsEnabled As Boolean

        Public Shared Sub EnableFormSkins()
            FormSkinsEnabled = True
        End Sub

        Public Shared Sub EnableMdiFormSkins()
            MdiFormSkinsEnabled = True
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel()
        Public Property SkinName As String = String.Empty

        ''' <summary>
        ''' Only stores the name; DevExpress applies the named skin to every control that follows
        ''' the default look and feel.
        ''' </summary>
        Public Sub SetSkinStyle(skinName As String)
            Me.SkinName = skinName
        End Sub
    End Class
End Namespace

Namespace DevExpress.Data
    Public Class SelectionChangedEventArgs
        Inherits EventArgs

        Public Property ControllerRow As Integer
    End Class

    Public Delegate Sub SelectionChangedEventHandler(sender As Object, e As SelectionChangedEventArgs)
End Namespace

Namespace DevExpress.Dialogs.Core.Localization
    Public Enum DialogsStringId
        AllFilesFilter
        DefaultDirNameSaveStr
        DefaultDirNameStr
        DescriptionSaveStr
        DescriptionStr
        DirNameLabelStr
        DlgMoveLabelText
        DlgLinkLabelText
        DlgCopyLabelText
        Explorer
        FileNotFound
        PathNotFound
        FileOpenErrorMsg
        FileOpenErrorHeaderMsg
        FileOverwriteWarningMsg
        CreatePathWarningMsg
        InvalidDirMsgTemplate
        InaccessiblePlace
        LocationRequiresElevationMsgTemplate
        OverwriteCaption
        ReadOnlyError
        RootFolderError
        ConfirmObjectMoving
        ConfirmCreatingShortcutToObject
        ConfirmObjectCopying
        ExtraLargeIcons
        LargeIcons
        MediumIcons
        SmallIcons
        ViewText_Details
        ViewText_Tiles
        ViewText_Content
        Menu_OpenSelection
        Menu_Expand
        Menu_Collapse
        Menu_Open
        Menu_OpenWithCommandText
        Menu_ShowInExplorer
        Menu_Rename
        Menu_Edit
        Menu_Format
        Menu_Eject
        Menu_CreateShortcut
        Menu_ExtractAll
        Menu_PreviousVersions
        Menu_GrantAccess
        Menu_FileOwnership
        Menu_PinToQuickAccess
        Menu_Manage
        Menu_MapNetworkDrive
        Menu_DisconnectNetworkDrive
        Menu_Personalize
        Menu_DisplaySettings
        Menu_Properties
        Menu_AddNetworkPlace
        PreviewLoading
        PreviewFolderEmpty
        PreviewSelectedFile
        PreviewUnavailable
    End Enum

    ''' <summary>The texts of the stand-in dialogs; the base answers with the id's name.</summary>
    Public Class DialogsResXLocalizer
        ''' <summary>
        ''' The DevExpress localizer returns the built-in dialog text for each id, where this stub
        ''' gives back the enum member's name.
        ''' </summary>
        Public Overridable Function GetLocalizedString(id As DialogsStringId) As String
            Return id.ToString()
        End Function
    End Class

    Public NotInheritable Class DialogsLocalizer
        Public Shared Property Active As DialogsResXLocalizer = New DialogsResXLocalizer()
    End Class
End Namespace
