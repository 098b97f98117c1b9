' Stand-in for the AdvancedDataGridView package's TreeGridView, TreeGridNode and TreeGridColumn
' (not served). Written from the callers in 001_CytoClus4 (ctrlSetsList, dlgSetCombiner): a
' DataGridView whose rows form a tree. Every node is a grid row; children sit below their parent
' (always expanded), the tree column indents them by level and draws the node's image.
Namespace AdvancedDataGridView

    Public Class TreeGridView
        Inherits DataGridView

        Public ReadOnly Property Nodes As TreeGridNodeCollection
        Public Property ImageList As ImageList

        Public Sub New()
            Nodes = New TreeGridNodeCollection(Me, Nothing)
        End Sub
    End Class

    Public Class TreeGridNode
        Inherits DataGridViewRow

        Public Property Nodes As TreeGridNodeCollection
        ''' <summary>Nothing for a top-level node.</summary>
        Public Property Parent As TreeGridNode
        Public Property ImageIndex As Integer = -1

        ''' <summary>Top-level nodes are level 1.</summary>
        Public ReadOnly Property Level As Integer
            Get
                Return If(Parent Is Nothing, 1, Parent.Level + 1)
            End Get
        End Property

        ' A grid that shares rows hands out clones of them; the clone keeps the tree fields.
        Public Overrides Function Clone() As Object
            Dim n As TreeGridNode = MyBase.Clone()
            n.Nodes = Nodes : n.Parent = Parent : n.ImageIndex = ImageIndex
            Return n
        End Function
    End Class

    Public Class TreeGridNodeCollection
        Inherits List(Of TreeGridNode)

        Private ReadOnly _grid As TreeGridView
        Private ReadOnly _owner As TreeGridNode

        Friend Sub New(grid As TreeGridView, owner As TreeGridNode)
            _grid = grid
            _owner = owner
        End Sub

        ''' <summary>Adds a row holding the values (one per column) right after the owner's last descendant.</summary>
        Public Overloads Function Add(ParamArray values() As Object) As TreeGridNode
            Dim row As New TreeGridNode With {.Parent = _owner}
            row.CreateCells(_grid, values)
            Dim index As Integer = If(_owner Is Nothing, _grid.Rows.Count, LastRowIndex(_owner) + 1)
            If index = _grid.Rows.Count Then _grid.Rows.Add(row) Else _grid.Rows.Insert(index, row)
            Dim node As TreeGridNode = _grid.Rows(index) ' the row the grid holds (a clone where it shares rows)
            node.Nodes = New TreeGridNodeCollection(_grid, node)
            MyBase.Add(node)
            Return node
        End Function

        Private Shared Function LastRowIndex(node As TreeGridNode) As Integer
            Return If(node.Nodes.Count = 0, node.Index, LastRowIndex(node.Nodes(node.Nodes.Count - 1)))
        End Function

        ''' <summary>Removes the nodes and all their descendants from the grid.</summary>
        Public Overloads Sub Clear()
            For Each node In Me
                node.Nodes.Clear()
                If node.Index >= 0 Then _grid.Rows.Remove(node)
            Next
            MyBase.Clear()
        End Sub
    End Class

    Public Class TreeGridColumn
        Inherits DataGridViewTextBoxColumn

        ''' <summary>Drawn for nodes whose ImageIndex has no image in the grid's ImageList.</summary>
        Public Property DefaultNodeImage As Image

        Public Sub New()
            CellTemplate = New TreeGridCell()
        End Sub
    End Class

    ''' <summary>The tree column's cell: indents its text by the node level and draws the node image.</summary>
    Public Class TreeGridCell
        Inherits DataGridViewTextBoxCell

        Private Const IndentWidth As Integer = 16

        Protected Overrides Sub Paint(g As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                      value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle,
                                      advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            Dim node = TryCast(OwningRow, TreeGridNode)
            Dim grid = TryCast(DataGridView, TreeGridView)
            Dim image As Image = Nothing
            If node IsNot Nothing AndAlso grid IsNot Nothing AndAlso grid.ImageList IsNot Nothing AndAlso node.ImageIndex >= 0 AndAlso node.ImageIndex < grid.ImageList.Images.Count Then
                image = grid.ImageList.Images(node.ImageIndex)
            ElseIf TypeOf OwningColumn Is TreeGridColumn Then
                image = DirectCast(OwningColumn, TreeGridColumn).DefaultNodeImage
            End If
            Dim indent As Integer = If(node Is Nothing, 0, (node.Level - 1) * IndentWidth)
            Dim imageWidth As Integer = If(image Is Nothing, 0, image.Width + 2)
            Dim p = cellStyle.Padding
            cellStyle.Padding = New Padding(p.Left + indent + imageWidth, p.Top, p.Right, p.Bottom)
            MyBase.Paint(g, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
            cellStyle.Padding = p
            If image IsNot Nothing Then
                g.DrawImage(image, cellBounds.Left + p.Left + indent + 2, cellBounds.Top + (cellBounds.Height - image.Height) \ 2, image.Width, image.Height)
            End If
        End Sub
    End Class

End Namespace
