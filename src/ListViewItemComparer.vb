Imports System.Globalization

''' <summary>
''' Sorts a list view by one column, comparing that column as text, dates or numbers.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Public Enum ComparerMode
        [String]
        DateTime
        [Integer]
    End Enum

    ' One mode per column; a column without one is compared in the constructor's mode.
    Public ComparerModes As ComparerMode()
    Public Order As SortOrder
    Private _column As Integer
    Private _mode As ComparerMode

    Public Sub New()
        Me.New(0, SortOrder.None, ComparerMode.String)
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder, ByVal mode As ComparerMode)
        _column = column
        Me.Order = order
        _mode = mode
    End Sub

    ''' <summary>
    ''' Setting the column that is already sorted reverses the order; another column sorts
    ''' ascending.
    ''' </summary>
    Public Property SortColumn() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            If value = _column Then
                Order = If(Order = SortOrder.Descending, SortOrder.Ascending, SortOrder.Descending)
            Else
                _column = value
                Order = SortOrder.Ascending
            End If
        End Set
    End Property

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' Mono sorts on each Items.Add, before the new item has its subitems; a missing one is blank.
        Dim a As String = If(_column < CType(x, ListViewItem).SubItems.Count, CType(x, ListViewItem).SubItems(_column).Text, "")
        Dim b As String = If(_column < CType(y, ListViewItem).SubItems.Count, CType(y, ListViewItem).SubItems(_column).Text, "")
        Dim mode As ComparerMode = _mode
        If ComparerModes IsNot Nothing AndAlso _column < ComparerModes.Length Then mode = ComparerModes(_column)
        Dim result As Integer
        Select Case mode
            Case ComparerMode.DateTime
                Dim da, db As Date
                Date.TryParse(a, da)
                Date.TryParse(b, db)
                result = Date.Compare(da, db)
            Case ComparerMode.Integer
                ' Sizes are shown with group separators ("12,345"); a blank one counts as 0.
                Dim na, nb As Long
                Long.TryParse(a, NumberStyles.AllowThousands, CultureInfo.CurrentCulture, na)
                Long.TryParse(b, NumberStyles.AllowThousands, CultureInfo.CurrentCulture, nb)
                result = na.CompareTo(nb)
            Case Else
                result = String.Compare(a, b, StringComparison.CurrentCultureIgnoreCase)
        End Select
        If Order = SortOrder.Descending Then result = -result
        Return result
    End Function
End Class
