' Edits a DataGrid column through one hidden ComboBox hosted on the grid. Edit moves the combo
' over the cell, loads the current value and attaches the selection handler. A user selection sets
' isEditing and tells the grid that editing began. Commit writes the selected item to the row only
' when that flag is set, Abort just clears the flag, and both detach the handler. Paint draws the
' cell text itself, using Format for numeric and date values.
Imports System.Windows.Forms

Namespace nsFunction

Public Class classDataGrid_ComboColumn
    Inherits DataGridColumnStyle
    ''' <summary>
    ''' One combo serves every row, and SetDataGridInColumn places it in the grid's Controls.
    ''' </summary>
    Private lCombo As New ComboBox()
    Private isEditing As Boolean

    Public Sub New()
        lCombo.Visible = False
    End Sub

    ''' <summary>
    ''' DropDownList limits the choice to the listed items. The Collection is 1-based, hence the
    ''' loop from 1 to Count, and Nothing leaves the list empty.
    ''' </summary>
    Public Sub New(ByRef pCol As Collection)
        Me.New()
        Dim pi As Integer
        lCombo.DropDownStyle = ComboBoxStyle.DropDownList
        lCombo.Items.Clear()
        If pCol Is Nothing Then
        Else
            For pi = 1 To pCol.Count
                lCombo.Items.Add(pCol(pi))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Holds the format string used by Paint: Strings.Format applies it to numeric cells and
    ''' DateTime.ToString to date cells.
    ''' </summary>
    Public Property Format() As String
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        ' Annuler l'événement ne sélectionne pas
        isEditing = False
        RemoveHandler lCombo.SelectedIndexChanged, AddressOf _
            SelectedIndexChanged
        Invalidate()
    End Sub 'Abort

    Protected Overrides Function Commit(ByVal dataSource As _
        CurrencyManager, ByVal rowNum As Integer) As Boolean
        ' Valider l'événement ne sélectionne pas
        lCombo.Bounds = Rectangle.Empty
        RemoveHandler lCombo.SelectedIndexChanged, AddressOf _
            SelectedIndexChanged
        ' No selection since Edit means there is nothing to write, and the edit still counts as
        ' accepted.
        If (Not isEditing) Then Return True
        isEditing = False

        ' With no selected item the cell keeps its value. A failed cast or write makes Commit
        ' return False, so the grid does not take the edit as done.
        Try
            ' Obtenir la valeur nouvelle à partir du contrôle et la définir dans le DataGrid
            If lCombo.SelectedItem Is Nothing Then
                'do nothing
            Else
                Dim newValue As String
                newValue = CType(lCombo.SelectedItem, String)
                SetColumnValueAtRow(dataSource, rowNum, newValue)
            End If

        Catch
            Return False
        End Try
        Invalidate()
        Return True
    End Function 'Commit

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        Dim oldValue As String
        oldValue = CType(GetColumnValueAtRow(source, rowNum), String)

        If cellIsVisible Then
            ' Insets the combo by 2 pixels on each side, so a 100 by 20 cell at (10, 40) gives a
            ' combo at (12, 42) sized 96 by 16.
            lCombo.Bounds = New Rectangle(bounds.X + 2, bounds.Y + 2, _
            bounds.Width - 4, bounds.Height - 4)
            lCombo.Text = oldValue
            lCombo.Visible = True
            ' The handler is attached after Text is set, so loading the old value cannot mark the
            ' cell as edited.
            AddHandler lCombo.SelectedIndexChanged, AddressOf SelectedIndexChanged
        Else
            lCombo.Text = oldValue
            lCombo.Visible = False
        End If
        If lCombo.Visible Then DataGridTableStyle.DataGrid.Invalidate(bounds)
    End Sub 'Edit

    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As Size
        ' Height is the combo's preferred height plus the 4 pixels of the Edit inset; width is
        ' fixed at 100.
        Dim ps As Size = New Size(100, lCombo.PreferredHeight + 4)
        Return ps
    End Function 'GetPreferredSize
    Protected Overrides Function GetMinimumHeight() As Integer
        Return lCombo.PreferredHeight + 4
    End Function
    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) As Integer
        Return lCombo.PreferredHeight + 4
    End Function
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer)
        Paint(g, bounds, source, rowNum, False)
    End Sub 'Paint

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)
        ' The shorter overloads paint with a red background and blue text.
        Paint(g, bounds, source, rowNum, Brushes.Red, Brushes.Blue, alignToRight)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, _
    ByVal backBrush As Brush, ByVal foreBrush As Brush, _
    ByVal alignToRight As Boolean)
        Dim oldValue As String
        oldValue = CType(GetColumnValueAtRow(source, rowNum), String)

        Dim r As Rectangle
        r = bounds
        g.FillRectangle(backBrush, r)
        ' The text starts 2 pixels lower and the rectangle loses those 2 pixels, so its bottom
        ' edge stays in place.
        r.Offset(0, 2)
        r.Height = r.Height - 2
        ' IsNumeric is tested first, so a numeric string is formatted as a number even if it could
        ' also be read as a date.
        If IsNumeric(oldValue) Then
            Dim V1 As Double = CDbl(oldValue)
            g.DrawString(Strings.Format(V1, Format), _
             DataGridTableStyle.DataGrid.Font, _
             foreBrush, RectangleF.FromLTRB(r.X, r.Y, _
             r.Right, r.Bottom))
        ElseIf IsDate(oldValue) Then
            Dim V2 As DateTime = CDate(oldValue)
            g.DrawString(V2.ToString(Format), _
             DataGridTableStyle.DataGrid.Font, _
             foreBrush, RectangleF.FromLTRB(r.X, r.Y, _
             r.Right, r.Bottom))
        Else
            g.DrawString(oldValue.ToString(), _
                         DataGridTableStyle.DataGrid.Font, _
                         foreBrush, RectangleF.FromLTRB(r.X, r.Y, _
                         r.Right, r.Bottom))
        End If
    End Sub

    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)
        ' Moves the combo from any previous parent into the new grid; a Nothing grid just detaches
        ' it.
        If Not lCombo.Parent Is Nothing Then _
        lCombo.Parent.Controls.Remove(lCombo)
        If Not value Is Nothing Then _
        value.Controls.Add(lCombo)

    End Sub 'SetDataGridInColumn

    Private Sub SelectedIndexChanged(ByVal sender As Object, _
    ByVal e As System.EventArgs)
        isEditing = True
        ' ColumnStartedEditing tells the grid that this column is now editing, so the grid will
        ' later call Commit or Abort.
        Me.ColumnStartedEditing(lCombo)
    End Sub 'SelectedIndexChanged
End Class
End Namespace
