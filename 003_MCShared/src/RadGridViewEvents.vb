' Attaches event handlers to Telerik RadGridView controls so that one named fill column stretches
' over the remaining width, tagged columns are best-fitted after an edit, a row is made current
' after rows change, and the default context menu is cancelled. AddEventsToGrid stores its options
' in instance fields shared by every grid attached to the same instance, so a later call
' overwrites the fill column name and flags for earlier grids too. Dispose detaches all handler
' kinds from every grid recorded in AttachedGrids.
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI

Public Class RadGridViewEvents
    Implements IDisposable

    ''' <summary>
    ''' Last grid passed to AddEventsToGrid with an option that needs it. The RowsChanged, column
    ''' property, width and edit handlers act on this grid, not on the sender.
    ''' </summary>
    Private Grid As RadGridView = Nothing
    ''' <summary>
    ''' Every grid ever passed in, kept so Dispose can remove handlers from each one.
    ''' </summary>
    Private AttachedGrids As New List(Of RadGridView)
    Private AddResizeOnRowsChanged As Boolean = False
    Private SelectRowOnAction As Boolean = False
    Private ShowDefaultContextMenu As Boolean = False
    ''' <summary>
    ''' Text searched for in a column's tag to decide whether it is best-fitted after an edit.
    ''' </summary>
    Private BestFitTag As String = "BestFit"
    ''' <summary>
    ''' Lower bound for the fill column's width when little space is left.
    ''' </summary>
    Private MinfillColumnWidth As Integer = 150

    ''' <summary>
    ''' Width left for the fill column is the grid width minus each other visible ungrouped column's
    ''' width less one. For example, width 800 with other columns of 200 and 150, no groups, row
    ''' header 20 and a visible scrollbar 17 wide gives 800-199-149-20-17 = 415.
    ''' </summary>
    Public Sub SetFillColumn(ByVal Grid As RadGridView, ByVal col As GridViewColumn)

        'This code will fill the width of the Grid.This sub should be called on 'resize' and 'OnValueChanged' events of grid 

        Dim Gridwidth As Integer = Grid.Width

        ' Casting each column to GridViewDataColumn means every column of the grid must be of that
        ' type.
        For Each GridCol As GridViewDataColumn In Grid.Columns
            If GridCol.IsVisible And Not Grid.GroupDescriptors.Contains(GridCol.Name, False) Then
                If col.Name <> GridCol.Name Then Gridwidth -= GridCol.Width - 1
            End If
        Next

        ' Subtracting the whole expression removes 22 per group descriptor and the row header
        ' width, then adds back 1 per group, so each group costs 21 pixels net.
        Gridwidth -= (Grid.GroupDescriptors.Count() * 22) + Grid.TableElement.RowHeaderColumnWidth - (1 * Grid.GroupDescriptors.Count())
        ' With a view definition this takes off one pixel and adds back one per group.
        If Not IsNothing(Grid.ViewDefinition) Then Gridwidth -= 1 - (1 * Grid.GroupDescriptors.Count())

        ' A visibility of 0 (Visible) means the vertical scrollbar takes width from the rows.
        If Grid.GridViewElement.TableElement.VScrollBar.Visibility = 0 Then Gridwidth -= Grid.GridViewElement.TableElement.VScrollBar.Size.Width

        ' Never narrower than MinfillColumnWidth, so the column stays usable when the grid is
        ' small.
        If Gridwidth > MinfillColumnWidth Then
            col.Width = Gridwidth
        Else
            col.Width = MinfillColumnWidth
        End If
    End Sub

    ''' <summary>
    ''' When grouped, the first row of the first group is selected instead of Rows(0).
    ''' </summary>
    Public Sub SelectFirstGridRow(ByVal Grid_ As RadGridView)
        With Grid_
            If .Rows.Count > 0 Then
                If .GroupDescriptors.Count > 0 Then
                    .Groups(0)(0).IsCurrent = True
                Else
                    .Rows(0).IsCurrent = True
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Each call overwrites the shared options for this instance; ContextMenuOpening is always
    ''' attached, the other handlers only for their own option.
    ''' </summary>
    Public Sub AddEventsToGrid(ByVal Grid_ As RadGridView, Optional ByVal FillColName_ As String = "", Optional ByVal AddResize As Boolean = False, _
                               Optional ByVal AddResizeOnGroupByChanged As Boolean = False, Optional ByVal AddSelectionOnRowsChanged As Boolean = False, _
                               Optional ByVal AddResizeOnRowsChanged_ As Boolean = False, Optional ByVal AddResizeOnColumnViewchanged As Boolean = False, Optional ByVal ShowDefaultContextMenu_ As Boolean = False, _
                               Optional ByVal BestFitcolumns As Boolean = False, Optional ByVal BestFitTag_ As String = "BestFit", _
                               Optional ByVal AddResizeOnColumnWidthChanged As Boolean = False, Optional ByVal MinfillColumnWidth_ As Integer = 150)

        ColName = FillColName_
        AddResizeOnRowsChanged = AddResizeOnRowsChanged_
        SelectRowOnAction = AddSelectionOnRowsChanged
        ShowDefaultContextMenu = ShowDefaultContextMenu_
        MinfillColumnWidth = MinfillColumnWidth_
        ' The grid is recorded only once, even if this is called again for it.
        If Not AttachedGrids.Contains(Grid_) Then AttachedGrids.Add(Grid_)
        If AddResize Then AddHandler Grid_.Resize, AddressOf RadGridView_Resize
        If AddResizeOnGroupByChanged Then AddHandler Grid_.GroupByChanged, AddressOf RadGridView_GroupByChanged
        If AddResizeOnRowsChanged_ Or AddSelectionOnRowsChanged Then
            Grid = Grid_
            AddHandler Grid_.RowsChanged, AddressOf RadGridView_RowsChanged
        End If

        AddHandler Grid_.ContextMenuOpening, AddressOf Data1_ContextMenuOpening
        If AddResizeOnColumnViewchanged Then
            Grid = Grid_
            ' Only the columns present now get the visibility handler; columns added later do not.
            For Each col As GridViewDataColumn In Grid_.Columns
                AddHandler col.RadPropertyChanged, AddressOf Column_RadPropertyChanged
            Next
        End If

        If AddResizeOnColumnWidthChanged Then
            Grid = Grid_
            AddHandler Grid_.ColumnWidthChanged, AddressOf Data1_ColumnWidthChanged
        End If

        If BestFitcolumns = True Then
            Grid = Grid_
            BestFitTag = BestFitTag_
            AddHandler Grid_.CellEndEdit, AddressOf Data1_CellEndEdit
        End If

    End Sub


    ''' <summary>
    ''' Uses the Grid field, so the edited column index is read against the last attached grid.
    ''' </summary>
    Private Sub Data1_CellEndEdit(sender As Object, e As GridViewCellEventArgs)
        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then
            Dim val

            With Grid
                If BestFitTag.Trim.Length > 0 Then
                    ' An empty BestFitTag best-fits every edited column; otherwise only columns
                    ' whose tag text contains it.
                    val = .Columns(e.ColumnIndex).GetValue(SoftexEngine.ColumnProperties.TagProperty)
                    If Not IsDBNull(val) Then
                        If val.ToString.Contains(BestFitTag) Then .Columns(e.ColumnIndex).BestFit()
                    End If
                Else
                    .Columns(e.ColumnIndex).BestFit()
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Name of the fill column; handlers do nothing on grids without a column of this name.
    ''' </summary>
    Private ColName As String
    ''' <summary>
    ''' Skipping the fill column's own width change stops its resize here from raising this event
    ''' again and refitting in a loop.
    ''' </summary>
    Private Sub Data1_ColumnWidthChanged(sender As Object, e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        With Grid
            If .Columns.Contains(ColName) Then
                If Grid.Columns(ColName).Index <> e.ColumnIndex Then SetFillColumn(Grid, .Columns(ColName))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Cancelled unless ShowDefaultContextMenu was set on the last AddEventsToGrid call.
    ''' </summary>
    Private Sub Data1_ContextMenuOpening(sender As Object, e As Telerik.WinControls.UI.ContextMenuOpeningEventArgs)
        If Not ShowDefaultContextMenu Then e.Cancel = True
    End Sub

    Private Sub RadGridView_GroupByChanged(sender As Object, e As Telerik.WinControls.UI.GridViewCollectionChangedEventArgs)
        With DirectCast(sender, RadGridView)
            If .Columns.Contains(ColName) Then SetFillColumn(sender, .Columns(ColName))
        End With
    End Sub

    Private Sub RadGridView_Resize(sender As Object, e As EventArgs)
        'The columns are filled on every resize so that the grid and its child grids of different widths stay responsive

        With DirectCast(sender, RadGridView)
            If .Columns.Contains(ColName) Then
                SetFillColumn(sender, .Columns(ColName))
            End If
        End With

        ' Records the scrollbar state so RowsChanged can tell when it flips.
        IsVisible = DirectCast(sender, RadGridView).GridViewElement.TableElement.VScrollBar.Visibility
    End Sub
    ''' <summary>
    ''' Refits when any watched column is shown or hidden, which changes the space the fill column
    ''' can take.
    ''' </summary>
    Private Sub Column_RadPropertyChanged(ByVal sender As Object, ByVal e As Telerik.WinControls.RadPropertyChangedEventArgs)
        If e.Property.Name = "IsVisible" AndAlso Grid.Columns.Contains(ColName) Then
            SetFillColumn(Grid, Grid.Columns(ColName))
        End If
    End Sub


    ''' <summary>
    ''' Last seen vertical scrollbar visibility, stored as an integer for comparison in RowsChanged.
    ''' </summary>
    Private IsVisible As Integer
    ''' <summary>
    ''' Kept per instance. For actions other than Add, Remove and
    ''' ItemChanged, the previous index is reused.
    ''' </summary>
    Private NewIndex As Integer
    ''' <summary>
    ''' For Add and ItemChanged the row at the event's new index becomes current; for Remove the
    ''' first row, or the first row of the first group when grouped.
    ''' </summary>
    Private Sub RadGridView_RowsChanged(sender As Object, e As Telerik.WinControls.UI.GridViewCollectionChangedEventArgs)
        If SelectRowOnAction Then
            Select Case e.Action
                Case Telerik.WinControls.Data.NotifyCollectionChangedAction.Add
                    NewIndex = DirectCast(e, NotifyCollectionChangedEventArgs).NewStartingIndex
                ' If the last row was removed the count is zero, so NewIndex keeps its old value
                ' and the guard below skips selection.
                Case Telerik.WinControls.Data.NotifyCollectionChangedAction.Remove
                    With Grid
                        If .Rows.Count > 0 Then
                            If .GroupDescriptors.Count > 0 Then
                                NewIndex = .Groups(0)(0).Index
                            Else
                                NewIndex = 0
                            End If
                        End If
                    End With
                Case Telerik.WinControls.Data.NotifyCollectionChangedAction.ItemChanged
                    NewIndex = DirectCast(e, NotifyCollectionChangedEventArgs).NewStartingIndex
            End Select

            ' Guards against an index past the end, for example after rows shrank below the
            ' remembered index.
            If NewIndex < Grid.Rows.Count Then Grid.Rows(NewIndex).IsCurrent = True
        End If
        If AddResizeOnRowsChanged Then
            ' Refits only when the scrollbar appeared or disappeared, since that alone changes the
            ' free width between row changes.
            If CInt(Grid.GridViewElement.TableElement.VScrollBar.Visibility) <> IsVisible AndAlso Grid.Columns.Contains(ColName) Then
                SetFillColumn(Grid, Grid.Columns(ColName))
            End If

            IsVisible = Grid.GridViewElement.TableElement.VScrollBar.Visibility
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs once; later calls do nothing because disposedValue is already set.
        If Not Me.disposedValue Then
            If disposing Then
                ' Every handler kind is removed whether or not it was added; removing a handler
                ' that is not attached has no effect in .NET.
                For Each g As RadGridView In AttachedGrids
                    RemoveHandler g.Resize, AddressOf RadGridView_Resize
                    RemoveHandler g.GroupByChanged, AddressOf RadGridView_GroupByChanged
                    RemoveHandler g.RowsChanged, AddressOf RadGridView_RowsChanged
                    RemoveHandler g.ContextMenuOpening, AddressOf Data1_ContextMenuOpening
                    RemoveHandler g.ColumnWidthChanged, AddressOf Data1_ColumnWidthChanged
                    RemoveHandler g.CellEndEdit, AddressOf Data1_CellEndEdit
                    For Each col As GridViewColumn In g.Columns
                        RemoveHandler col.RadPropertyChanged, AddressOf Column_RadPropertyChanged
                    Next
                Next
                AttachedGrids.Clear()
                Grid = Nothing
            End If
        End If
        ' Set even when disposing is False, so a later Dispose(True) would not detach handlers.
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
