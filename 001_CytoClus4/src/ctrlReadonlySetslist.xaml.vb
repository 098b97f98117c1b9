' A read-only sets list that hides the toolbar and lets cells change only from code. Selecting a
' set raises requestSetSelected instead of applying the choice here, so the host decides what to
' do.
Imports System.Windows.Forms

Imports AdvancedDataGridView

Public Class ctrlReadonlySetslist
    Inherits ctrlSetsList


    Public Event requestSetSelected(listId As Integer)

    ''' <summary>
    ''' Replaces the base selection behaviour with the event, so listeners receive the list id.
    ''' </summary>
    Protected Overrides Sub SelectSet(listid As Integer)
        RaiseEvent requestSetSelected(listid)
    End Sub

    Public Sub New()
        MyBase.New()
        Me.ToolStrip1.Visible = False
        Me.tgvSets.EditMode = DataGridViewEditMode.EditProgrammatically
    End Sub

    Public Sub New(ByVal workspace As WorkspaceController)
        MyBase.New(workspace)
        Me.ToolStrip1.Visible = False
        removeChildSets = True
        HideUnassignedParticleSet = True
        Me.tgvSets.EditMode = DataGridViewEditMode.EditProgrammatically
        Me.tgvSets.Columns(1).Visible = True
        Me.tgvSets.Columns(2).Visible = False

        'hide all columns from the plugin column on
        For i As Integer = 4 To Me.tgvSets.Columns.Count - 1
            Me.tgvSets.Columns(i).Visible = False
        Next

        ' The flags above are set before this first fill, so it already applies them.
        updateSets(-1)
    End Sub

    Private Sub setsGridView_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles tgvSets.CellClick
        'forces an event when clicking on a row 
    End Sub

    Private Sub setsGridView_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles tgvSets.CellDoubleClick
    End Sub

    Public Function getSelectedSetName() As String
        ' Reads column 3 of the first selected row, so at least one row must be selected.
        Return Me.tgvSets.SelectedRows.Item(0).Cells(3).Value
    End Function


End Class
