' Stand-in for DevExpress.XtraTreeList: the folder tree, built on TreeView. Only the members
' WebAssetVault calls.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes

Namespace DevExpress.XtraTreeList.Nodes
    Public Class TreeListNode
        Inherits TreeNode

        Public Sub New(text As String)
            MyBase.New(text)
        End Sub

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        Public Property SelectImageIndex As Integer
            Get
                Return SelectedImageIndex
            End Get
            Set(value As Integer)
                SelectedImageIndex = value
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraTreeList.Columns
    Public Class TreeListColumn
        Public Property Caption As String = String.Empty
        Public Property FieldName As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
    End Class
End Namespace

Namespace DevExpress.XtraTreeList
    Public Class BeforeExpandEventArgs
        Inherits EventArgs

        Public ReadOnly Property Node As TreeListNode
        Public Property CanExpand As Boolean = True

        Public Sub New(node As TreeListNode)
            Me.Node = node
        End Sub
    End Class

    Public Delegate Sub BeforeExpandEventHandler(sender As Object, e As BeforeExpandEventArgs)

    Public Class FocusedNodeChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property Node As TreeListNode
        Public ReadOnly Property OldNode As TreeListNode

        Public Sub New(oldNode As TreeListNode, node As TreeListNode)
            Me.OldNode = oldNode
            Me.Node = node
        End Sub
    End Class

    Public Delegate Sub FocusedNodeChangedEventHandler(sender As Object, e As FocusedNodeChangedEventArgs)

    Public Class TreeListHitInfo
        Public Property Node As TreeListNode
    End Class

    Public Class TreeListOptionsBehavior
        Public Property Editable As Boolean = True
    End Class

    Public Class TreeListOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class TreeListOptionsView
        Public Property ShowColumns As Boolean = True
        Public Property ShowHorzLines As Boolean = True
        Public Property ShowVertLines As Boolean = True
        Public Property ShowIndicator As Boolean = True
    End Class

    ''' <summary>
    ''' One-column tree without headers. BeforeExpand comes before a node opens (lazy loading);
    ''' FocusedNodeChanged follows every change of the focused node.
    ''' </summary>
    Public Class TreeList
        Inherits TreeView
        Implements ISupportInitialize
        Private _borderStyle As BorderStyles
        Private _selectImageList As SvgImageCollection
        Private _focused As TreeListNode

        ''' <summary>
        ''' The stub stores these columns but never reads them and draws one text per node, whereas
        ''' a DevExpress TreeList shows a cell for each visible column.
        ''' </summary>
        Public ReadOnly Property Columns As New List(Of TreeListColumn)
        ''' <summary>
        ''' These option objects are only stored, and nothing in this stub reads them; in DevExpress
        ''' they switch in-place editing, focused-cell drawing, column headers, grid lines and the
        ''' row indicator.
        ''' </summary>
        Public ReadOnly Property OptionsBehavior As New TreeListOptionsBehavior()
        Public ReadOnly Property OptionsSelection As New TreeListOptionsSelection()
        Public ReadOnly Property OptionsView As New TreeListOptionsView()
        Public Shadows Event BeforeExpand As BeforeExpandEventHandler
        Public Event FocusedNodeChanged As FocusedNodeChangedEventHandler

        Public Sub New()
            HideSelection = False
            FullRowSelect = True
            ShowLines = False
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

        Public Property RowHeight As Integer
            Get
                Return ItemHeight
            End Get
            Set(value As Integer)
                ItemHeight = value
            End Set
        End Property

        Public Property SelectImageList As SvgImageCollection
            Get
                Return _selectImageList
            End Get
            Set(value As SvgImageCollection)
                If _selectImageList IsNot Nothing Then RemoveHandler _selectImageList.Changed, AddressOf OnImagesChanged
                _selectImageList = value
                If value IsNot Nothing Then AddHandler value.Changed, AddressOf OnImagesChanged
                ImageList = value?.ToImageList()
            End Set
        End Property

        Public Property FocusedNode As TreeListNode
            Get
                Return _focused
            End Get
            Set(value As TreeListNode)
                If value Is Nothing Then
                    SelectedNode = Nothing
                    SetFocused(Nothing)
                Else
                    SelectedNode = value
                    SetFocused(value)
                End If
            End Set
        End Property

        Private Sub OnImagesChanged(sender As Object, e As EventArgs)
            ImageList = _selectImageList.ToImageList()
        End Sub

        Private Sub SetFocused(node As TreeListNode)
            If ReferenceEquals(_focused, node) Then Return
            Dim old = _focused
            _focused = node
            RaiseEvent FocusedNodeChanged(Me, New FocusedNodeChangedEventArgs(old, node))
        End Sub

        ''' <summary>Adds a node showing the first value of data under parent (a root when Nothing).</summary>
        Public Function AppendNode(data As Object, parentNode As TreeListNode, tag As Object) As TreeListNode
            Dim values = TryCast(data, Object())
            ' Only the first element of an array is shown, unlike DevExpress, which puts each
            ' value of the array into its own column.
            Dim first = If(values IsNot Nothing, If(values.Length > 0, values(0), Nothing), data)
            Dim node As New TreeListNode(If(first Is Nothing, String.Empty, first.ToString())) With {.Tag = tag}
            If parentNode Is Nothing Then Nodes.Add(node) Else parentNode.Nodes.Add(node)
            Return node
        End Function

        Public Function CalcHitInfo(point As Point) As TreeListHitInfo
            Return New TreeListHitInfo() With {.Node = TryCast(GetNodeAt(point), TreeListNode)}
        End Function

        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            Dim args As New BeforeExpandEventArgs(TryCast(e.Node, TreeListNode))
            RaiseEvent BeforeExpand(Me, args)
            e.Cancel = Not args.CanExpand
            MyBase.OnBeforeExpand(e)
        End Sub

        Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            SetFocused(TryCast(e.Node, TreeListNode))
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing here; in DevExpress they hold back layout updates until
        ''' initialization ends.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
