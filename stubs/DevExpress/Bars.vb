' Stand-in for DevExpress.XtraBars: bars become a MenuStrip, ToolStrips and a StatusStrip, and
' popup menus a ContextMenuStrip. Only the members WebAssetVault calls.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraBars
    Public Enum BarCanDockStyle
        All
        Standalone
        Top
        Bottom
    End Enum

    Public Enum BarDockStyle
        None
        Top
        Bottom
        Standalone
    End Enum

    Public Enum BarItemVisibility
        Always
        Never
        OnlyInCustomizing
        OnlyInRuntime
    End Enum

    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
    End Enum

    Public Enum BarItemPaintStyle
        Standard
        Caption
        CaptionInMenu
        CaptionGlyph
    End Enum

    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink

        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>One place where an item shows: a ToolStripItem in a menu, toolbar or status bar.</summary>
    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Friend ReadOnly ToolStripItem As ToolStripItem

        Friend Sub New(item As BarItem, toolStripItem As ToolStripItem)
            Me.Item = item
            Me.ToolStripItem = toolStripItem
        End Sub
    End Class

    Public Class HighlightedLinkChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Link As BarItemLink
        Public ReadOnly Property PrevLink As BarItemLink

        Public Sub New(link As BarItemLink, prevLink As BarItemLink)
            Me.Link = link
            Me.PrevLink = prevLink
        End Sub
    End Class

    Public Delegate Sub HighlightedLinkChangedEventHandler(sender As Object, e As HighlightedLinkChangedEventArgs)

    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean

        Public Sub New(item As BarItem)
            Me.New(item, False)
        End Sub

        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item
            Me.BeginGroup = beginGroup
        End Sub
    End Class

    Public Class LinksInfo
        Inherits List(Of LinkPersistInfo)
    End Class

    Public Class BarItemAppearance
        ''' <summary>
        ''' Only Normal is applied to the links, and only its font and fore colour; Hovered and
        ''' Pressed are never read here, while DevExpress uses them for hot and pressed items.
        ''' </summary>
        Public ReadOnly Property Normal As New AppearanceObject()
        Public ReadOnly Property Hovered As New AppearanceObject()
        Public ReadOnly Property Pressed As New AppearanceObject()
    End Class

    ''' <summary>Base of the bar items. Every change reaches all links at once.</summary>
    Public MustInherit Class BarItem
        Inherits Component
        Private _caption As String = String.Empty
        Private _hint As String = String.Empty
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility
        Private _alignment As BarItemLinkAlignment
        Private _paintStyle As BarItemPaintStyle
        Private _glyph As Image
        Friend Manager As BarManager
        Friend ReadOnly Links As New List(Of BarItemLink)

        Public Property Id As Integer
        Public Property Name As String = String.Empty
        Public ReadOnly Property ItemAppearance As New BarItemAppearance()
        Public ReadOnly Property ImageOptions As New SvgImageOptions()
        Public Event ItemClick As ItemClickEventHandler

        Protected Sub New()
            ImageOptions.Changed = Sub()
                                       _glyph = ImageOptions.Render()
                                       UpdateLinks()
                                   End Sub
            AddHandler ItemAppearance.Normal.Changed, Sub() UpdateLinks()
        End Sub

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty) : UpdateLinks()
            End Set
        End Property

        Public Property Hint As String
            Get
                Return _hint
            End Get
            Set(value As String)
                _hint = If(value, String.Empty) : UpdateLinks()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value : UpdateLinks()
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value : UpdateLinks()
            End Set
        End Property

        Public Property Alignment As BarItemLinkAlignment
            Get
                Return _alignment
            End Get
            Set(value As BarItemLinkAlignment)
                _alignment = value : UpdateLinks()
            End Set
        End Property

        Public Property PaintStyle As BarItemPaintStyle
            Get
                Return _paintStyle
            End Get
            Set(value As BarItemPaintStyle)
                _paintStyle = value : UpdateLinks()
            End Set
        End Property

        ''' <summary>What a click on any link does: raises ItemClick with this item.</summary>
        Public Overridable Sub PerformClick()
            If Not _enabled Then Return
            ' The event always reports the item's first link, not the one clicked, unlike
            ' DevExpress, whose e.Link is the clicked link.
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, Links.FirstOrDefault()))
        End Sub

        ''' <summary>A new link for a menu (drop-down) or for a tool/status bar.</summary>
        Friend Overridable Function CreateToolStripItem(inMenu As Boolean, inStatusBar As Boolean) As ToolStripItem
            If inMenu Then Return New ToolStripMenuItem()
            Return New ToolStripButton()
        End Function

        Friend Function CreateLink(inMenu As Boolean, inStatusBar As Boolean) As ToolStripItem
            Dim tsi = CreateToolStripItem(inMenu, inStatusBar)
            tsi.Tag = Me
            Dim link As New BarItemLink(Me, tsi)
            Links.Add(link)
            AddHandler tsi.Click, Sub() PerformClick()
            AddHandler tsi.MouseEnter, Sub() Manager?.OnHighlightedLinkChanged(link)
            AddHandler tsi.MouseLeave, Sub() Manager?.OnHighlightedLinkChanged(Nothing)
            UpdateLink(link, inMenu)
            Return tsi
        End Function

        Protected Sub UpdateLinks()
            ' A caption set on a worker thread reaches the bars on the UI thread.
            Dim host = Links.Select(Function(l) l.ToolStripItem.Owner).FirstOrDefault(Function(o) o IsNot Nothing AndAlso o.IsHandleCreated)
            If host IsNot Nothing AndAlso host.InvokeRequired Then
                host.BeginInvoke(New MethodInvoker(AddressOf UpdateLinks))
                Return
            End If
            For Each link In Links
                UpdateLink(link, TypeOf link.ToolStripItem.Owner Is ToolStripDropDown)
            Next
        End Sub

        Protected Overridable Sub UpdateLink(link As BarItemLink, inMenu As Boolean)
            Dim tsi = link.ToolStripItem
            tsi.Text = _caption
            tsi.ToolTipText = _hint
            tsi.Enabled = _enabled
            ' Only Never hides a link here; OnlyInCustomizing items stay visible at run time,
            ' unlike DevExpress, which shows them only while customizing.
            tsi.Visible = (_visibility <> BarItemVisibility.Never)
            tsi.Alignment = If(_alignment = BarItemLinkAlignment.Right, ToolStripItemAlignment.Right, ToolStripItemAlignment.Left)
            tsi.Image = _glyph
            If Not inMenu Then
                tsi.DisplayStyle = If(_glyph IsNot Nothing AndAlso _paintStyle = BarItemPaintStyle.CaptionGlyph, ToolStripItemDisplayStyle.ImageAndText,
                                      If(_glyph IsNot Nothing AndAlso _caption.Length = 0, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.Text))
            End If
            Dim appearance = ItemAppearance.Normal
            If appearance.Options.UseFont AndAlso appearance.Font IsNot Nothing Then tsi.Font = appearance.Font
            If appearance.Options.UseForeColor AndAlso Not appearance.ForeColor.IsEmpty Then tsi.ForeColor = appearance.ForeColor
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarCheckItem
        Inherits BarItem
        Private _checked As Boolean

        Public Property GroupIndex As Integer
        Public Event CheckedChanged As ItemClickEventHandler

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                If value AndAlso GroupIndex <> 0 AndAlso Manager IsNot Nothing Then
                    For Each other In Manager.Items.OfType(Of BarCheckItem)()
                        If other IsNot Me AndAlso other.GroupIndex = GroupIndex Then other.Checked = False
                    Next
                End If
                UpdateLinks()
                RaiseEvent CheckedChanged(Me, New ItemClickEventArgs(Me, Links.FirstOrDefault()))
            End Set
        End Property

        ''' <summary>A click flips Checked (in a group it only checks), then raises ItemClick.</summary>
        Public Overrides Sub PerformClick()
            If Not Enabled Then Return
            Checked = If(GroupIndex <> 0, True, Not _checked)
            MyBase.PerformClick()
        End Sub

        Protected Overrides Sub UpdateLink(link As BarItemLink, inMenu As Boolean)
            MyBase.UpdateLink(link, inMenu)
            Dim menuItem = TryCast(link.ToolStripItem, ToolStripMenuItem)
            If menuItem IsNot Nothing Then menuItem.Checked = _checked
            Dim button = TryCast(link.ToolStripItem, ToolStripButton)
            If button IsNot Nothing Then button.Checked = _checked
        End Sub
    End Class

    ''' <summary>A drop-down of links; Popup is raised before it opens.</summary>
    Public Class BarSubItem
        Inherits BarItem

        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public Event Popup As EventHandler

        Friend Overrides Function CreateToolStripItem(inMenu As Boolean, inStatusBar As Boolean) As ToolStripItem
            Dim dropDownItem As ToolStripDropDownItem = If(inMenu, DirectCast(New ToolStripMenuItem(), ToolStripDropDownItem), New ToolStripDropDownButton())
            BarManager.AddLinks(dropDownItem.DropDownItems, LinksPersistInfo, True, False)
            AddHandler dropDownItem.DropDownOpening, Sub() RaiseEvent Popup(Me, EventArgs.Empty)
            Return dropDownItem
        End Function

        Public Overrides Sub PerformClick()
            RaiseEvent Popup(Me, EventArgs.Empty)
            MyBase.PerformClick()
        End Sub
    End Class

    Public Class BarStaticItem
        Inherits BarItem

        Public Property AutoSize As BarStaticItemSize = BarStaticItemSize.Content
        ''' <summary>
        ''' Border is stored but never drawn in this stub, while a DevExpress static item draws the
        ''' chosen border.
        ''' </summary>
        Public Property Border As BorderStyles

        Friend Overrides Function CreateToolStripItem(inMenu As Boolean, inStatusBar As Boolean) As ToolStripItem
            If inStatusBar Then
                Return New ToolStripStatusLabel() With {.Spring = (AutoSize = BarStaticItemSize.Spring), .TextAlign = ContentAlignment.MiddleLeft}
            End If
            Return New ToolStripLabel()
        End Function
    End Class

    ''' <summary>An editor in a bar; with a progress-bar editor it shows a progress bar following EditValue.</summary>
    Public Class BarEditItem
        Inherits BarItem
        Private _editValue As Object

        Public Property Edit As RepositoryItem
        Public Property EditWidth As Integer = 100

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value : UpdateLinks()
            End Set
        End Property

        Friend Overrides Function CreateToolStripItem(inMenu As Boolean, inStatusBar As Boolean) As ToolStripItem
            If TypeOf Edit Is RepositoryItemProgressBar Then Return New ToolStripProgressBar() With {.Width = EditWidth}
            ' Any repository item other than a progress bar becomes a plain text box here, whereas
            ' DevExpress hosts the actual editor, such as a combo box.
            Return New ToolStripTextBox() With {.Width = EditWidth}
        End Function

        Protected Overrides Sub UpdateLink(link As BarItemLink, inMenu As Boolean)
            MyBase.UpdateLink(link, inMenu)
            Dim progress = TryCast(link.ToolStripItem, ToolStripProgressBar)
            If progress IsNot Nothing Then
                Dim position = 0
                If _editValue IsNot Nothing Then Integer.TryParse(_editValue.ToString(), position)
                progress.Value = Math.Max(progress.Minimum, Math.Min(progress.Maximum, position))
                progress.Text = String.Empty
            ElseIf TypeOf link.ToolStripItem Is ToolStripTextBox Then
                link.ToolStripItem.Text = If(_editValue Is Nothing, String.Empty, _editValue.ToString())
            End If
        End Sub
    End Class

    Public Class OptionsBar
        ''' <summary>
        ''' None of these options is read when the strips are built, so quick customization,
        ''' multi-line and whole-row bars and border settings have no effect here, unlike
        ''' DevExpress.
        ''' </summary>
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DrawBorder As Boolean = True
        Public Property DrawDragBorder As Boolean = True
        Public Property MultiLine As Boolean
        Public Property UseWholeRow As Boolean
    End Class

    Public Class Bar
        Public Property BarName As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property CanDockStyle As BarCanDockStyle
        ''' <summary>
        ''' DockCol is never read; top bars are ordered by DockRow only, and bars cannot be dragged,
        ''' floated or redocked here as DevExpress allows.
        ''' </summary>
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public Property StandaloneBarDockControl As StandaloneBarDockControl
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public ReadOnly Property OptionsBar As New OptionsBar()
    End Class

    ''' <summary>A docking area of the form: the bars docked there are put in it.</summary>
    Public Class BarDockControl
        Inherits Panel

        Public Property Manager As BarManager
    End Class

    Public Class StandaloneBarDockControl
        Inherits BarDockControl
    End Class

    Public Class BarItems
        Inherits List(Of BarItem)
    End Class

    ''' <summary>Builds the bars on EndInit: the main menu, tool bars, the status bar and standalone bars.</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize
        Private _highlighted As BarItemLink

        ''' <summary>
        ''' These flags are only stored; nothing here reads them, whereas DevExpress uses them to
        ''' allow runtime customization and the toolbars popup.
        ''' </summary>
        Public Property AllowCustomization As Boolean = True
        Public Property AllowMoveBarOnToolbar As Boolean = True
        Public Property AllowQuickCustomization As Boolean = True
        Public Property AllowShowToolbarsPopup As Boolean = True
        Public Property Form As Control
        Public Property MainMenu As Bar
        Public Property StatusBar As Bar
        Public Property MaxItemId As Integer
        Public ReadOnly Property Bars As New List(Of Bar)
        Public ReadOnly Property DockControls As New List(Of BarDockControl)
        Public ReadOnly Property Items As New BarItems()
        Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
        Public Event HighlightedLinkChanged As HighlightedLinkChangedEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Friend Sub OnHighlightedLinkChanged(link As BarItemLink)
            Dim previous = _highlighted
            _highlighted = link
            RaiseEvent HighlightedLinkChanged(Me, New HighlightedLinkChangedEventArgs(link, previous))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each item In Items
                item.Manager = Me
            Next
            Dim top = DockControls.FirstOrDefault(Function(d) d.Dock = DockStyle.Top AndAlso TypeOf d IsNot StandaloneBarDockControl)
            Dim bottom = DockControls.FirstOrDefault(Function(d) d.Dock = DockStyle.Bottom AndAlso TypeOf d IsNot StandaloneBarDockControl)
            ' Top bars are stacked by DockRow; a control docked Top later sits above the earlier ones.
            Dim topBars = Bars.Where(Function(b) b.DockStyle = BarDockStyle.Top).OrderByDescending(Function(b) b.DockRow).ToList()
            For Each bar In topBars
                Dim strip As ToolStrip = If(bar Is MainMenu, New MenuStrip(), New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden})
                AddLinks(strip.Items, bar.LinksPersistInfo, False, False)
                Place(strip, If(top, Form))
            Next
            For Each bar In Bars.Where(Function(b) b.DockStyle = BarDockStyle.Bottom)
                Dim strip As ToolStrip = If(bar Is StatusBar, New StatusStrip() With {.SizingGrip = False}, New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden})
                AddLinks(strip.Items, bar.LinksPersistInfo, False, bar Is StatusBar)
                Place(strip, If(bottom, Form))
            Next
            ' Bars docked None, and standalone bars without a dock control, get no strip at all in
            ' this stub, while DevExpress shows a None-docked bar floating.
            For Each bar In Bars.Where(Function(b) b.DockStyle = BarDockStyle.Standalone AndAlso b.StandaloneBarDockControl IsNot Nothing)
                Dim strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
                AddLinks(strip.Items, bar.LinksPersistInfo, False, False)
                Place(strip, bar.StandaloneBarDockControl)
            Next
            If top IsNot Nothing Then FitHeight(top)
            If bottom IsNot Nothing Then FitHeight(bottom)
        End Sub

        Private Shared Sub Place(strip As ToolStrip, host As Control)
            If host Is Nothing Then Return
            strip.Dock = If(TypeOf strip Is StatusStrip, DockStyle.Bottom, DockStyle.Top)
            host.Controls.Add(strip)
            If TypeOf host Is StandaloneBarDockControl Then host.Height = strip.PreferredSize.Height
        End Sub

        Private Shared Sub FitHeight(host As Control)
            host.Height = host.Controls.Cast(Of Control)().Sum(Function(c) c.PreferredSize.Height)
        End Sub

        Friend Shared Sub AddLinks(target As ToolStripItemCollection, links As LinksInfo, inMenu As Boolean, inStatusBar As Boolean)
            For Each info In links
                If info.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator() With {.Alignment = If(info.Item.Alignment = BarItemLinkAlignment.Right, ToolStripItemAlignment.Right, ToolStripItemAlignment.Left)})
                target.Add(info.Item.CreateLink(inMenu, inStatusBar))
            Next
        End Sub
    End Class

    ''' <summary>A context menu of links, shown by ShowPopup after BeforePopup.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize
        Private _menu As ContextMenuStrip

        Public Property Manager As BarManager
        Public Property Name As String = String.Empty
        Public ReadOnly Property LinksPersistInfo As New LinksInfo()
        Public Event BeforePopup As CancelEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Sub ShowPopup(screenPoint As Point)
            Dim e As New CancelEventArgs()
            RaiseEvent BeforePopup(Me, e)
            If e.Cancel Then Return
            If _menu Is Nothing Then
                _menu = New ContextMenuStrip()
                BarManager.AddLinks(_menu.Items, LinksPersistInfo, True, False)
            End If
            _menu.Show(screenPoint)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
