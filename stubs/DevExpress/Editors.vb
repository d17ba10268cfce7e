' Stand-in for DevExpress.XtraEditors, built on System.Windows.Forms. Only the members
' WebAssetVault calls.
Imports DevExpress.Dialogs.Core.Localization
Imports DevExpress.Utils
Imports DevExpress.Utils.Svg
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
        Flat
        HotFlat
        UltraFlat
        Style3D
    End Enum

    Public Enum ButtonPredefines
        Glyph
        Combo
        DropDown
        Ellipsis
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum

    Public Enum PictureSizeMode
        Clip
        Stretch
        Zoom
        Squeeze
    End Enum

    Public Class EditorButton
        Public ReadOnly Property Kind As ButtonPredefines

        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>Base of the editors' Properties bags.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = String.Empty

        ''' <summary>True between BeginInit and EndInit: the editor raises no change events then.</summary>
        Public ReadOnly Property IsLoading As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _IsLoading = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _IsLoading = False
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Friend Owner As TextEdit
        Private _nullValuePrompt As String = String.Empty

        Public Property NullValuePrompt As String
            Get
                Return _nullValuePrompt
            End Get
            Set(value As String)
                _nullValuePrompt = If(value, String.Empty)
                Owner?.UpdatePrompt()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.ReadOnly
            End Get
            Set(value As Boolean)
                If Owner IsNot Nothing Then Owner.ReadOnly = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
    End Class

    Public Class ComboBoxItemCollection
        Private ReadOnly _items As ComboBox.ObjectCollection
        Private ReadOnly _owner As ComboBox

        Friend Sub New(owner As ComboBox)
            _owner = owner
            _items = owner.Items
        End Sub

        Public Function Add(item As Object) As Integer
            Return _items.Add(item)
        End Function

        Public Sub AddRange(items As Object())
            _items.AddRange(items)
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public Function IndexOf(item As Object) As Integer
            Return _items.IndexOf(item)
        End Function

        Public Sub BeginUpdate()
            _owner.BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            _owner.EndUpdate()
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits List(Of EditorButton)
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItem
        Private ReadOnly _owner As ComboBoxEdit
        Private _textEditStyle As TextEditStyles

        Friend Sub New(owner As ComboBoxEdit)
            _owner = owner
            Items = New ComboBoxItemCollection(owner)
        End Sub

        Public ReadOnly Property Items As ComboBoxItemCollection
        ''' <summary>
        ''' Buttons is only stored in this stub and nothing reads it, so adding or removing an
        ''' EditorButton changes nothing on screen, unlike DevExpress, where this collection sets
        ''' the buttons the combo box shows.
        ''' </summary>
        Public ReadOnly Property Buttons As New EditorButtonCollection()

        Public Property TextEditStyle As TextEditStyles
            Get
                Return _textEditStyle
            End Get
            Set(value As TextEditStyles)
                _textEditStyle = value
                _owner.DropDownStyle = If(value = TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            End Set
        End Property
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItem
        Private ReadOnly _owner As SpinEdit
        Private _isFloatValue As Boolean = True

        Friend Sub New(owner As SpinEdit)
            _owner = owner
        End Sub

        Public Property IsFloatValue As Boolean
            Get
                Return _isFloatValue
            End Get
            Set(value As Boolean)
                _isFloatValue = value
                _owner.DecimalPlaces = If(value, 2, 0)
            End Set
        End Property

        Public Property MinValue As Decimal
            Get
                Return _owner.Minimum
            End Get
            Set(value As Decimal)
                _owner.Minimum = value
            End Set
        End Property

        Public Property MaxValue As Decimal
            Get
                Return _owner.Maximum
            End Get
            Set(value As Decimal)
                _owner.Maximum = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Private ReadOnly _owner As CheckEdit

        Friend Sub New(owner As CheckEdit)
            _owner = owner
        End Sub

        Public Property Caption As String
            Get
                Return _owner.Text
            End Get
            Set(value As String)
                _owner.Text = value
            End Set
        End Property
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Private ReadOnly _owner As PictureEdit
        Private _sizeMode As PictureSizeMode = PictureSizeMode.Clip
        Private _nullText As String = String.Empty
        Private _zoomPercent As Double = 100

        Friend Sub New(owner As PictureEdit)
            _owner = owner
            AddHandler Appearance.Changed, Sub() _owner.ApplyAppearance()
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject()
        ''' <summary>
        ''' These five settings are only stored in this stub and nothing reads them, so mouse-drag
        ''' scrolling, wheel zoom, the context menu, the scroll bars and the border stay the same
        ''' whatever they hold, unlike DevExpress, where each one changes how a PictureEdit behaves
        ''' or is drawn.
        ''' </summary>
        Public Property AllowScrollViaMouseDrag As Boolean
        Public Property AllowZoomOnMouseWheel As DefaultBoolean
        Public Property ShowMenu As Boolean = True
        Public Property ShowScrollBars As Boolean
        Public Property BorderStyle As BorderStyles

        Public Property NullText As String
            Get
                Return _nullText
            End Get
            Set(value As String)
                _nullText = If(value, String.Empty)
                _owner.Invalidate()
            End Set
        End Property

        Public Property SizeMode As PictureSizeMode
            Get
                Return _sizeMode
            End Get
            Set(value As PictureSizeMode)
                _sizeMode = value
                _owner.ApplySizeMode()
            End Set
        End Property

        Public Property ZoomPercent As Double
            Get
                Return _zoomPercent
            End Get
            Set(value As Double)
                _zoomPercent = value
                _owner.ApplySizeMode()
            End Set
        End Property
    End Class

    Public Class RepositoryItemTrackBar
        Inherits RepositoryItem
        Private ReadOnly _owner As TrackBarControl

        Friend Sub New(owner As TrackBarControl)
            _owner = owner
        End Sub

        Public Property Minimum As Integer
            Get
                Return _owner.Minimum
            End Get
            Set(value As Integer)
                _owner.Minimum = value
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _owner.Maximum
            End Get
            Set(value As Integer)
                _owner.Maximum = value
            End Set
        End Property

        Public Property SmallChange As Integer
            Get
                Return _owner.SmallChange
            End Get
            Set(value As Integer)
                _owner.SmallChange = value
            End Set
        End Property

        Public Property LargeChange As Integer
            Get
                Return _owner.LargeChange
            End Get
            Set(value As Integer)
                _owner.LargeChange = value
            End Set
        End Property

        Public Property TickFrequency As Integer
            Get
                Return _owner.TickFrequency
            End Get
            Set(value As Integer)
                _owner.TickFrequency = value
            End Set
        End Property

        Public Property TickStyle As TickStyle
            Get
                Return _owner.TickStyle
            End Get
            Set(value As TickStyle)
                _owner.TickStyle = value
            End Set
        End Property
    End Class

    ''' <summary>Progress bar settings; also the editor of a status-bar progress item.</summary>
    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem

        ''' <summary>
        ''' ShowTitle is only stored here and the bar draws no text, unlike DevExpress, where true
        ''' shows the progress as a title on the bar.
        ''' </summary>
        Public Property ShowTitle As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum ImageAlignToText
        None
        LeftCenter
        LeftTop
        TopCenter
        RightCenter
    End Enum

    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum

    Public Enum SplitCollapsePanel
        None
        Panel1
        Panel2
    End Enum

    ''' <summary>The SVG image of a label, button or bar item, drawn at SvgImageSize.</summary>
    Public Class SvgImageOptions
        Friend Changed As Action
        Private _svgImage As SvgImage
        Private _svgImageSize As Size = New Size(16, 16)

        Public Property SvgImageColorizationMode As SvgImageColorizationMode
        Public Property Alignment As ContentAlignment = ContentAlignment.MiddleLeft
        Public Property ImageToTextAlignment As ImageAlignToText

        Public Property SvgImage As SvgImage
            Get
                Return _svgImage
            End Get
            Set(value As SvgImage)
                _svgImage = value : Changed?.Invoke()
            End Set
        End Property

        Public Property SvgImageSize As Size
            Get
                Return _svgImageSize
            End Get
            Set(value As Size)
                _svgImageSize = value : Changed?.Invoke()
            End Set
        End Property

        ''' <summary>The rendered image, or Nothing when no SVG is set.</summary>
        Friend Function Render() As Image
            If _svgImage Is Nothing Then Return Nothing
            Return _svgImage.Render(If(_svgImageSize.IsEmpty, New Size(16, 16), _svgImageSize))
        End Function
    End Class

    ''' <summary>Base form: takes the default font and supplies DeviceDpi and DpiChanged, which Mono lacks.</summary>
    Public Class XtraForm
        Inherits Form

        ''' <summary>
        ''' This stub declares DpiChanged but never raises it, so its handlers never run, unlike a
        ''' Windows Forms form on Windows, which raises DpiChanged when the form moves to a screen
        ''' with another DPI.
        ''' </summary>
        Public Shadows Event DpiChanged As EventHandler(Of DpiChangedEventArgs)

        Public Sub New()
            If WindowsFormsSettings.DefaultFont IsNot Nothing Then Font = WindowsFormsSettings.DefaultFont
        End Sub

        Public Shadows ReadOnly Property DeviceDpi As Integer
            Get
                Try
                    Using g = CreateGraphics()
                        Return CInt(g.DpiX)
                    End Using
                Catch
                    Return 96
                End Try
            End Get
        End Property
    End Class

    Public Class DpiChangedEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property DeviceDpiOld As Integer
        Public ReadOnly Property DeviceDpiNew As Integer

        Public Sub New(oldDpi As Integer, newDpi As Integer)
            DeviceDpiOld = oldDpi
            DeviceDpiNew = newDpi
        End Sub
    End Class

    Public NotInheritable Class WindowsFormsSettings
        Public Shared Property DefaultFont As Font
        Public Shared Property CompactUIMode As DefaultBoolean = DefaultBoolean.Default
        Public Shared Property DpiAware As Boolean

        ''' <summary>
        ''' Here SetDPIAware only sets the DpiAware flag and calls no Windows API, so the process
        ''' keeps the DPI awareness it already had, unlike DevExpress, where this call makes the
        ''' process DPI-aware.
        ''' </summary>
        Public Shared Sub SetDPIAware()
            DpiAware = True
        End Sub
    End Class

    Public NotInheritable Class XtraMessageBox
        Public Shared Function Show(owner As IWin32Window, text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            ' This stub shows the plain Windows Forms MessageBox with the system look, unlike
            ' DevExpress, whose XtraMessageBox is drawn in the application's skin.
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function
    End Class

    ''' <summary>A small modal box: prompt, a text box holding the default text, OK and Cancel.</summary>
    Public NotInheritable Class XtraInputBox
        ''' <summary>The entered text, or Nothing when the box is cancelled.</summary>
        Public Shared Function Show(owner As IWin32Window, prompt As String, title As String, defaultText As String) As String
            Using box As New Form() With {.Text = title, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False,
                                          .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(360, 120), .ShowInTaskbar = False}
                If WindowsFormsSettings.DefaultFont IsNot Nothing Then box.Font = WindowsFormsSettings.DefaultFont
                ' The prompt wraps, and the box grows by the lines it needs beyond the first.
                Dim extra = Math.Max(0, TextRenderer.MeasureText(prompt, box.Font, New Size(336, 0), TextFormatFlags.WordBreak).Height - 24)
                box.ClientSize = New Size(360, 120 + extra)
                Dim label As New Label() With {.Text = prompt, .AutoSize = False, .Bounds = New Rectangle(12, 10, 336, 24 + extra)}
                Dim input As New TextBox() With {.Text = If(defaultText, String.Empty), .Bounds = New Rectangle(12, 38 + extra, 336, 24), .Name = "txtInput"}
                Dim ok As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Bounds = New Rectangle(186, 80 + extra, 78, 28)}
                Dim cancel As New Button() With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Bounds = New Rectangle(270, 80 + extra, 78, 28)}
                box.Controls.AddRange(New Control() {label, input, ok, cancel})
                box.AcceptButton = ok
                box.CancelButton = cancel
                Return If(box.ShowDialog(owner) = DialogResult.OK, input.Text, Nothing)
            End Using
        End Function
    End Class

    Public Class XtraFolderBrowserDialog
        Implements IDisposable
        Private ReadOnly _dialog As New FolderBrowserDialog()

        Public Property Description As String
            Get
                Return _dialog.Description
            End Get
            Set(value As String)
                _dialog.Description = value
            End Set
        End Property

        Public Property SelectedPath As String
            Get
                Return _dialog.SelectedPath
            End Get
            Set(value As String)
                _dialog.SelectedPath = value
            End Set
        End Property

        Public Function ShowDialog(owner As IWin32Window) As DialogResult
            If String.IsNullOrEmpty(_dialog.Description) Then _dialog.Description = DialogsLocalizer.Active.GetLocalizedString(DialogsStringId.DescriptionStr)
            Return _dialog.ShowDialog(owner)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _dialog.Dispose()
        End Sub
    End Class

    Public Class XtraOpenFileDialog
        Implements IDisposable
        Private ReadOnly _dialog As New OpenFileDialog()

        Public Property Filter As String
            Get
                Return _dialog.Filter
            End Get
            Set(value As String)
                _dialog.Filter = value
            End Set
        End Property

        Public Property Multiselect As Boolean
            Get
                Return _dialog.Multiselect
            End Get
            Set(value As Boolean)
                _dialog.Multiselect = value
            End Set
        End Property

        Public Property Title As String
            Get
                Return _dialog.Title
            End Get
            Set(value As String)
                _dialog.Title = value
            End Set
        End Property

        Public ReadOnly Property FileNames As String()
            Get
                Return _dialog.FileNames
            End Get
        End Property

        Public Function ShowDialog(owner As IWin32Window) As DialogResult
            Return _dialog.ShowDialog(owner)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _dialog.Dispose()
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label
        Private _autoSizeMode As LabelAutoSizeMode

        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property ImageOptions As New SvgImageOptions()

        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, Sub() ApplyAppearance()
            ImageOptions.Changed = Sub()
                                       Image = ImageOptions.Render()
                                       ImageAlign = ImageOptions.Alignment
                                   End Sub
        End Sub

        Public Shadows Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                ' Horizontal and Vertical both just turn AutoSize on, so the label grows in width
                ' on one line in either mode, unlike DevExpress, where Vertical keeps the width,
                ' wraps the text and grows only in height.
                AutoSize = (value <> LabelAutoSizeMode.None)
            End Set
        End Property

        Private Sub ApplyAppearance()
            Appearance.ApplyTo(Me)
            If Appearance.Options.UseTextOptions Then
                TextAlign = Appearance.ContentAlignment()
                AutoEllipsis = (Appearance.TextOptions.Trimming = Trimming.EllipsisCharacter)
            End If
        End Sub

        ' A fixed-size label that may not wrap draws its text on one line, cut off at its edges.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If AutoSize OrElse Not Appearance.Options.UseTextOptions OrElse Appearance.TextOptions.WordWrap <> WordWrap.NoWrap Then
                MyBase.OnPaint(e)
                Return
            End If
            Dim flags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter Or TextFormatFlags.NoPrefix
            If Appearance.TextOptions.HAlignment = HorzAlignment.Center Then flags = flags Or TextFormatFlags.HorizontalCenter
            If Appearance.TextOptions.HAlignment = HorzAlignment.Far Then flags = flags Or TextFormatFlags.Right
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, If(Enabled, ForeColor, SystemColors.GrayText), flags)
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
        Private Shared ReadOnly _toolTips As New ToolTip()
        Private _toolTip As String = String.Empty

        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject()
        Public ReadOnly Property ImageOptions As New SvgImageOptions()
        ''' <summary>
        ''' ButtonStyle is only stored here and the button keeps the standard Windows Forms border
        ''' whatever it holds, unlike DevExpress, where it selects the button's border style.
        ''' </summary>
        Public Property ButtonStyle As BorderStyles

        Public Sub New()
            AddHandler Appearance.Changed, Sub() ApplyAppearance()
            AddHandler AppearanceDisabled.Changed, Sub() ApplyAppearance()
            ImageOptions.Changed = Sub()
                                       Image = ImageOptions.Render()
                                       If Image IsNot Nothing Then
                                           ImageAlign = ContentAlignment.MiddleLeft
                                           TextImageRelation = TextImageRelation.ImageBeforeText
                                       End If
                                   End Sub
        End Sub

        Public Property ToolTip As String
            Get
                Return _toolTip
            End Get
            Set(value As String)
                _toolTip = If(value, String.Empty)
                _toolTips.SetToolTip(Me, _toolTip)
            End Set
        End Property

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            ApplyAppearance()
        End Sub

        Private Sub ApplyAppearance()
            Dim source = If(Enabled, Appearance, AppearanceDisabled)
            If Appearance.Options.UseFont AndAlso Appearance.Font IsNot Nothing Then Font = Appearance.Font
            ForeColor = If(source.Options.UseForeColor AndAlso Not source.ForeColor.IsEmpty, source.ForeColor, SystemColors.ControlText)
            If source.Options.UseBackColor AndAlso Not source.BackColor.IsEmpty Then
                BackColor = source.BackColor
            Else
                UseVisualStyleBackColor = True
            End If
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Private _borderStyle As BorderStyles

        Public ReadOnly Property Appearance As New AppearanceObject()

        Public Sub New()
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        End Sub

        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyles)
                _borderStyle = value
                MyBase.BorderStyle = If(value = BorderStyles.NoBorder, Windows.Forms.BorderStyle.None, Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize

        Public ReadOnly Property AppearanceCaption As New AppearanceObject()

        Public Sub New()
            AddHandler AppearanceCaption.Changed, Sub() AppearanceCaption.ApplyTo(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class XtraScrollableControl
        Inherits Panel
    End Class

    Public Class SplitGroupPanel
        Inherits Panel

        Public Property MinSize As Integer
    End Class

    Public Class SplitGroupPanelCollapsedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Collapsed As Boolean

        Public Sub New(collapsed As Boolean)
            Me.Collapsed = collapsed
        End Sub
    End Class

    ''' <summary>
    ''' Two panels and a splitter. SplitterPosition is the size of the fixed panel (Panel1 unless
    ''' FixedPanel is Panel2), as the designers give it.
    ''' </summary>
    Public Class SplitContainerControl
        Inherits SplitContainer
        Implements ISupportInitialize
        Private _fixedPanel As SplitFixedPanel = SplitFixedPanel.Panel1
        Private _splitterPosition As Integer = 100
        Private _applying As Boolean

        Public Shadows ReadOnly Property Panel1 As New SplitGroupPanel() With {.Dock = DockStyle.Fill}
        Public Shadows ReadOnly Property Panel2 As New SplitGroupPanel() With {.Dock = DockStyle.Fill}
        Public Property CollapsePanel As SplitCollapsePanel = SplitCollapsePanel.None
        Public Event SplitterPositionChanged As EventHandler
        Public Event SplitGroupPanelCollapsed As EventHandler(Of SplitGroupPanelCollapsedEventArgs)

        Public Sub New()
            MyBase.Panel1.Controls.Add(Panel1)
            MyBase.Panel2.Controls.Add(Panel2)
            Orientation = Orientation.Vertical
        End Sub

        Public Property Horizontal As Boolean
            Get
                Return Orientation = Orientation.Vertical
            End Get
            Set(value As Boolean)
                Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
                ApplyPosition()
            End Set
        End Property

        Public Shadows Property FixedPanel As SplitFixedPanel
            Get
                Return _fixedPanel
            End Get
            Set(value As SplitFixedPanel)
                _fixedPanel = value
                MyBase.FixedPanel = If(value = SplitFixedPanel.Panel2, Windows.Forms.FixedPanel.Panel2, If(value = SplitFixedPanel.Panel1, Windows.Forms.FixedPanel.Panel1, Windows.Forms.FixedPanel.None))
                ApplyPosition()
            End Set
        End Property

        Public Property SplitterPosition As Integer
            Get
                Return _splitterPosition
            End Get
            Set(value As Integer)
                If _splitterPosition = value Then Return
                _splitterPosition = value
                ApplyPosition()
                RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Collapsed As Boolean
            Get
                Return If(CollapsePanel = SplitCollapsePanel.Panel2, Panel2Collapsed, Panel1Collapsed)
            End Get
            Set(value As Boolean)
                If value = Collapsed Then Return
                If CollapsePanel = SplitCollapsePanel.Panel2 Then Panel2Collapsed = value Else Panel1Collapsed = value
                RaiseEvent SplitGroupPanelCollapsed(Me, New SplitGroupPanelCollapsedEventArgs(value))
            End Set
        End Property

        Private ReadOnly Property Extent As Integer
            Get
                Return If(Orientation = Orientation.Vertical, Width, Height)
            End Get
        End Property

        Private Sub ApplyPosition()
            If _applying Then Return
            Dim available = Extent - SplitterWidth
            If available <= 0 Then Return
            Dim distance = If(_fixedPanel = SplitFixedPanel.Panel2, available - _splitterPosition, _splitterPosition)
            distance = Math.Max(0, Math.Min(available, distance))
            _applying = True
            Try
                If SplitterDistance <> distance Then SplitterDistance = distance
            Catch
            Finally
                _applying = False
            End Try
        End Sub

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            ApplyPosition()
        End Sub

        Private Sub HandleSplitterMoved(sender As Object, e As SplitterEventArgs) Handles Me.SplitterMoved
            If _applying Then Return
            Dim available = Extent - SplitterWidth
            Dim position = If(_fixedPanel = SplitFixedPanel.Panel2, available - SplitterDistance, SplitterDistance)
            If position <> _splitterPosition AndAlso position > 0 Then
                _splitterPosition = position
                RaiseEvent SplitterPositionChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ApplyPosition()
        End Sub
    End Class

    ''' <summary>Text box that shows its NullValuePrompt in grey while it is empty and not focused.</summary>
    Public Class TextEdit
        Inherits TextBox

        Public ReadOnly Property Properties As RepositoryItemTextEdit
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = CreateProperties()
            Properties.Owner = Me
        End Sub

        Protected Overridable Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemTextEdit()
        End Function

        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing, String.Empty, value.ToString())
            End Set
        End Property

        Friend Sub UpdatePrompt()
            Invalidate()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            Const WM_PAINT As Integer = &HF
            If m.Msg = WM_PAINT AndAlso TextLength = 0 AndAlso Not Focused AndAlso Properties.NullValuePrompt.Length > 0 AndAlso IsHandleCreated Then
                Using g = CreateGraphics()
                    TextRenderer.DrawText(g, Properties.NullValuePrompt, Font, ClientRectangle, SystemColors.GrayText,
                                          TextFormatFlags.Left Or TextFormatFlags.Top Or TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            UpdatePrompt()
            If Not Properties.IsLoading Then RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            UpdatePrompt()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            UpdatePrompt()
        End Sub
    End Class

    Public Class MemoEdit
        Inherits TextEdit

        Public Sub New()
            Multiline = True
            ScrollBars = Windows.Forms.ScrollBars.Vertical
            AcceptsReturn = True
        End Sub

        Protected Overrides Function CreateProperties() As RepositoryItemTextEdit
            Return New RepositoryItemMemoEdit()
        End Function
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox

        Public ReadOnly Property Properties As RepositoryItemComboBox
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemComboBox(Me)
        End Sub

        Public Property EditValue As Object
            Get
                Return SelectedItem
            End Get
            Set(value As Object)
                SelectedItem = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            If Properties.IsLoading Then Return
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class SpinEdit
        Inherits NumericUpDown

        Public ReadOnly Property Properties As RepositoryItemSpinEdit
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemSpinEdit(Me)
            DecimalPlaces = 2
        End Sub

        ''' <summary>The designers set the value before the range, so the range widens to take it.</summary>
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Dim number = Convert.ToDecimal(value)
                If number > Maximum Then Maximum = number
                If number < Minimum Then Minimum = number
                Me.Value = number
            End Set
        End Property

        Private Sub RaiseEditValueChanged(sender As Object, e As EventArgs) Handles Me.ValueChanged
            If Not Properties.IsLoading Then RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox

        Public ReadOnly Property Properties As RepositoryItemCheckEdit
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemCheckEdit(Me)
            AutoSize = True
        End Sub

        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = Convert.ToBoolean(value)
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If Properties.IsLoading Then Return
            MyBase.OnCheckedChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Picture box: Zoom fits the image, Clip shows it at ZoomPercent, centred; NullText when empty.</summary>
    Public Class PictureEdit
        Inherits PictureBox
        Implements ISupportInitialize

        Public ReadOnly Property Properties As RepositoryItemPictureEdit

        Public Sub New()
            Properties = New RepositoryItemPictureEdit(Me)
            ApplySizeMode()
        End Sub

        Friend Sub ApplyAppearance()
            BackColor = If(Properties.Appearance.Options.UseBackColor AndAlso Not Properties.Appearance.BackColor.IsEmpty, Properties.Appearance.BackColor, SystemColors.Window)
        End Sub

        Friend Sub ApplySizeMode()
            ' Clip maps to CenterImage, which shows the image at its own size, and every other
            ' mode maps to Zoom, so ZoomPercent changes nothing on screen, Stretch keeps the
            ' aspect ratio and Squeeze also enlarges small images; in DevExpress, Stretch fills
            ' the box without keeping the ratio, Squeeze only shrinks images larger than the box,
            ' and a clipped image is scaled by ZoomPercent.
            SizeMode = If(Properties.SizeMode = PictureSizeMode.Clip, PictureBoxSizeMode.CenterImage, PictureBoxSizeMode.Zoom)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(pe As PaintEventArgs)
            MyBase.OnPaint(pe)
            If Image Is Nothing AndAlso Properties.NullText.Length > 0 Then
                TextRenderer.DrawText(pe.Graphics, Properties.NullText, Font, ClientRectangle, SystemColors.GrayText,
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class TrackBarControl
        Inherits TrackBar
        Implements ISupportInitialize

        Public ReadOnly Property Properties As RepositoryItemTrackBar
        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Properties = New RepositoryItemTrackBar(Me)
        End Sub

        ''' <summary>The designers set the value before the range, so the range widens to take it.</summary>
        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(value As Integer)
                If value > Maximum Then Maximum = value
                If value < Minimum Then Minimum = value
                MyBase.Value = value
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return MyBase.Value
            End Get
            Set(value As Object)
                Me.Value = Convert.ToInt32(value)
            End Set
        End Property

        Private Sub RaiseEditValueChanged(sender As Object, e As EventArgs) Handles Me.ValueChanged
            If Not Properties.IsLoading Then RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' BeginInit is empty in this stub, so Properties.IsLoading stays false and
        ''' EditValueChanged is raised for every value the designer sets during initialization,
        ''' unlike DevExpress editors, whose BeginInit passes on to Properties.BeginInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ProgressBarControl
        Inherits ProgressBar

        Public ReadOnly Property Properties As New RepositoryItemProgressBar()

        Public Property Position As Integer
            Get
                Return Value
            End Get
            Set(value As Integer)
                Me.Value = Math.Max(Minimum, Math.Min(Maximum, value))
            End Set
        End Property
    End Class
End Namespace
