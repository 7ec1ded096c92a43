' Edits a DataGrid date column through one hidden DateTimePicker hosted on the grid, in the same
' cycle as the combo column. Edit places the picker over the cell and loads the value, and a value
' change marks the cell as edited and notifies the grid. Commit writes the picker's Value back
' only after such a change. Paint draws the date text using Format, or the short date pattern when
' Format is empty.
Imports System.Windows.Forms

Namespace nsFunction

Public Class classDataGrid_TimePickerColumn
    Inherits DataGridColumnStyle
    Private timePicker As New DateTimePicker()
    Private isEditing As Boolean

    Public Sub New()
        timePicker.Visible = False
    End Sub

    Protected Overrides Sub Abort(ByVal rowNum As Integer)
        ' Annuler l'événement ne sélectionne pas
        isEditing = False
        RemoveHandler timePicker.ValueChanged, AddressOf _
            TimePickerValueChanged
        Invalidate()
    End Sub 'Abort

    Protected Overrides Function Commit(ByVal dataSource As _
        CurrencyManager, ByVal rowNum As Integer) As Boolean
        ' Valider l'événement ne sélectionne pas
        timePicker.Bounds = Rectangle.Empty
        RemoveHandler timePicker.ValueChanged, AddressOf _
            TimePickerValueChanged
        ' With no ValueChanged since Edit, nothing is written and the edit is accepted.
        If (Not isEditing) Then Return True
        isEditing = False

        ' A failed write makes Commit return False, so the grid does not take the edit as done.
        Try
            ' Obtenir la valeur nouvelle à partir du contrôle et la définir dans le DataGrid
            Dim newValue As DateTime
            newValue = timePicker.Value
            SetColumnValueAtRow(dataSource, rowNum, newValue)
        Catch
            Return False
        End Try
        Invalidate()
        Return True
    End Function 'Commit

    Public Property Format() As String

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
        Dim oldValue As DateTime
        oldValue = CType(GetColumnValueAtRow(source, rowNum), DateTime)

        If cellIsVisible Then
            ' Uses the same 2-pixel inset as the combo column, so the picker is 4 pixels narrower
            ' and 4 pixels shorter than the cell.
            timePicker.Bounds = New Rectangle(bounds.X + 2, bounds.Y + 2, _
            bounds.Width - 4, bounds.Height - 4)
            timePicker.Value = oldValue
            timePicker.Visible = True
            ' The handler is attached after Value is set, so loading the old date does not count
            ' as an edit.
            AddHandler timePicker.ValueChanged, AddressOf TimePickerValueChanged
        Else
            timePicker.Value = oldValue
            timePicker.Visible = False
        End If
        If timePicker.Visible Then DataGridTableStyle.DataGrid.Invalidate(bounds)
    End Sub 'Edit

    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As Size
        ' Width is fixed at 100, and height is the picker's preferred height plus the 4 pixels of
        ' the Edit inset.
        Dim ps As Size = New Size(100, timePicker.PreferredHeight + 4)
        Return ps
    End Function 'GetPreferredSize

    Protected Overrides Function GetMinimumHeight() As Integer
        Return timePicker.PreferredHeight + 4
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) As Integer
        Return timePicker.PreferredHeight + 4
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

        Dim time As DateTime
        time = CType(GetColumnValueAtRow(source, rowNum), DateTime)

        Dim r As Rectangle
        r = bounds
        g.FillRectangle(backBrush, r)
        r.Offset(0, 2)
        r.Height = r.Height - 2
        Dim MonFormat As String
        ' An unset property is Nothing, which VB compares as equal to "", so it also falls back to
        ' "d", the culture's short date pattern.
        If Format = "" Then
            MonFormat = "d"
        Else
            MonFormat = Format
        End If
        g.DrawString(time.ToString(MonFormat), _
        DataGridTableStyle.DataGrid.Font, _
        foreBrush, RectangleF.FromLTRB(r.X, r.Y, _
        r.Right, r.Bottom))

    End Sub

    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)
        ' Moves the picker from any previous parent into the new grid; a Nothing grid just
        ' detaches it.
        If Not timePicker.Parent Is Nothing Then _
        timePicker.Parent.Controls.Remove(timePicker)
        If Not value Is Nothing Then _
        value.Controls.Add(timePicker)

    End Sub 'SetDataGridInColumn

    Private Sub TimePickerValueChanged(ByVal sender As Object, _
        ByVal e As System.EventArgs)
        isEditing = True
        ' Tells the grid that editing began, so it will call Commit or Abort for this cell.
        Me.ColumnStartedEditing(timePicker)
    End Sub 'TimePickerValueChanged
End Class
End Namespace
