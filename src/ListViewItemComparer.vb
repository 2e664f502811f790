' Orders ListView items for sorting by the text of one subitem column, compared as text, integers
' or dates, then adjusted for the sort direction. When a per-column mode table is set, each
' comparison picks the mode for the current column from it and overwrites Mode. Assigning the same
' column again flips the direction.
Option Explicit On
Option Strict On

Imports System
Imports System.Windows.Forms
Imports System.Collections

Public Class ListViewItemComparer
    Implements IComparer

    Public Enum ComparerMode
        [String] = 0
        [Integer] = 1
        DateTime = 2
    End Enum

    Private _column As Integer
    Private _order As SortOrder
    Private _mode As ComparerMode
    Private _columnModes As ComparerMode()

    Public Property Column() As Integer
        Get
            Return Me._column
        End Get
        Set(ByVal value As Integer)
            ' Example: when sorted ascending on column 2, setting Column to 2 again switches to
            ' descending, and then setting it to 3 keeps descending. None is never flipped.
            If Me._column = value Then
                'Reverse the current sort direction for this column.
                If (Me._order = SortOrder.Ascending) Then
                    Me._order = SortOrder.Descending
                ElseIf (Me._order = SortOrder.Descending) Then
                    Me._order = SortOrder.Ascending
                End If
            End If
            Me._column = value
        End Set
    End Property

    Public Property Order() As SortOrder
        Get
            Return Me._order
        End Get
        Set(ByVal value As SortOrder)
            Me._order = value
        End Set
    End Property

    Public Property Mode() As ComparerMode
        Get
            Return Me._mode
        End Get
        Set(ByVal value As ComparerMode)
            Me._mode = value
        End Set
    End Property

    Public WriteOnly Property ColumnModes() As ComparerMode()
        Set(ByVal value As ComparerMode())
            Me._columnModes = value
        End Set
    End Property

    Public Sub New(ByVal col As Integer, ByVal ord As SortOrder, ByVal cmod As ComparerMode)
        Me._column = col
        Me._order = ord
        Me._mode = cmod
    End Sub

    Public Sub New()
        Me._column = 0
        Me._order = SortOrder.Ascending
        Me._mode = ComparerMode.String
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        Dim returnValue As Integer = 0
        Dim listviewX As ListViewItem = CType(x, ListViewItem)
        Dim listviewY As ListViewItem = CType(y, ListViewItem)

        ' Columns beyond the table's length keep whatever mode was last in effect.
        If (Not Me._columnModes Is Nothing AndAlso Me._columnModes.Length > Me._column) Then
            Me._mode = Me._columnModes(Me._column)
        End If

        Select Case Me._mode
            Case ComparerMode.String
                ' String.Compare here is culture-sensitive and case-sensitive.
                returnValue = [String].Compare(listviewX.SubItems(Me._column).Text, listviewY.SubItems(Me._column).Text)
            ' Every subitem text in this column must parse as an integer, or Integer.Parse throws
            ' during the sort; DateTime mode has the same requirement for dates.
            Case ComparerMode.Integer
                returnValue = Integer.Parse(listviewX.SubItems(Me._column).Text).CompareTo(Integer.Parse(listviewY.SubItems(Me._column).Text))
            Case ComparerMode.DateTime
                returnValue = DateTime.Compare(DateTime.Parse(listviewX.SubItems(Me._column).Text), DateTime.Parse(listviewY.SubItems(Me._column).Text))
        End Select

        ' Negating reverses the order for Descending; None makes all items compare equal, leaving
        ' their order to the sort routine.
        If (Me._order = SortOrder.Descending) Then
            returnValue = -returnValue
        ElseIf (Me._order = SortOrder.None) Then
            returnValue = 0
        End If

        Return returnValue

    End Function

End Class
