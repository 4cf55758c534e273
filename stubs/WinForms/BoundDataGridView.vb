' Stand-in for the new-row members of System.Windows.Forms.DataGridView on a bound list, which
' fail under Mono: entering the "*" row re-enters OnUserAddedRow (a second AddNew commits the
' first, empty, row: NoNullAllowedException), and ending the edit in it cancels the typed row and
' throws ArgumentOutOfRangeException. Compiled into BRARAREL for 車輛資料's grid. Here the new row
' is added through the currency manager once, and leaving it commits it (or drops it when nothing
' was typed); the rest is the framework's DataGridView.
Imports System.Data

Public Class BoundDataGridView
    Inherits DataGridView

    Private Finishing As Boolean

    Private ReadOnly Property Manager As CurrencyManager
        Get
            If DataSource Is Nothing OrElse BindingContext Is Nothing Then Return Nothing
            Return TryCast(BindingContext(DataSource, If(DataMember, "")), CurrencyManager)
        End Get
    End Property

    ''' <summary>
    ''' The added, not yet committed item shown in the row, or Nothing.
    ''' </summary>
    Private Function Pending(rowIndex As Integer) As DataRowView
        Dim list = Manager
        If list Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= list.Count Then Return Nothing
        Dim item = TryCast(list.List(rowIndex), DataRowView)
        Return If(item IsNot Nothing AndAlso item.IsNew, item, Nothing)
    End Function

    Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
        If Manager Is Nothing Then
            MyBase.OnUserAddedRow(e)
        Else
            Manager.AddNew()
        End If
    End Sub

    ''' <summary>
    ''' Commits the added row the current cell is in, or drops it when every field is empty; a
    ''' commit the table refuses (an empty or repeated number) goes to DataError and keeps the row.
    ''' </summary>
    Private Function FinishPendingRow() As Boolean
        Dim row = If(CurrentCell IsNot Nothing, CurrentCell.RowIndex, -1)
        Dim item = Pending(row)
        If item Is Nothing Then Return True
        If IsCurrentCellInEditMode AndAlso Not EndEdit() Then Return False
        Dim empty = item.Row.ItemArray.All(Function(value) value Is DBNull.Value OrElse "".Equals(value))
        Finishing = True
        Try
            ' Leaves the row without moving the manager's position, which would end its edit.
            MyBase.SetCurrentCellAddressCore(-1, -1, True, False, False)
            If empty Then
                Manager.CancelCurrentEdit()
            Else
                Try
                    Manager.EndCurrentEdit()
                    ' Mono's DataView announces the committed row once more: show the list again.
                    Manager.Refresh()
                Catch ex As Exception
                    If row < Rows.Count Then MyBase.SetCurrentCellAddressCore(0, row, True, False, False)
                    OnDataError(True, New DataGridViewDataErrorEventArgs(ex, 0, row, DataGridViewDataErrorContexts.Commit))
                    Return False
                End Try
            End If
        Finally
            Finishing = False
        End Try
        Return True
    End Function

    Protected Overrides Function SetCurrentCellAddressCore(columnIndex As Integer, rowIndex As Integer, setAnchorCellAddress As Boolean, validateCurrentCell As Boolean, throughMouseClick As Boolean) As Boolean
        Dim row = If(CurrentCell IsNot Nothing, CurrentCell.RowIndex, -1)
        If Not Finishing AndAlso row >= 0 AndAlso rowIndex <> row AndAlso Pending(row) IsNot Nothing Then
            Dim toNewRow = rowIndex >= 0 AndAlso rowIndex < Rows.Count AndAlso Rows.SharedRow(rowIndex).IsNewRow
            Dim before = Rows.Count
            If Not FinishPendingRow() Then Return False
            ' The rows below a dropped row move up; the "*" row stays last.
            If rowIndex >= 0 Then
                If toNewRow Then
                    rowIndex = Rows.Count - 1
                ElseIf Rows.Count < before AndAlso rowIndex > row Then
                    rowIndex -= 1
                End If
                rowIndex = Math.Min(rowIndex, Rows.Count - 1)
                columnIndex = Math.Max(columnIndex, 0)
            End If
        End If
        Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
    End Function
End Class
