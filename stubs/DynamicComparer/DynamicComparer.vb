''' <summary>
''' Stand-in for outside code: the dynamic comparer library that Sequence sorts its outlets with.
''' Only what Sequence calls is here: a comparer made from a sort expression of one property name,
''' with an optional " desc" for descending order.
''' </summary>
Public Class DynamicComparer(Of T)
    Implements IComparer(Of T)

    Private ReadOnly _property As Reflection.PropertyInfo
    Private ReadOnly _descending As Boolean

    Public Sub New(ByVal sortExpression As String)
        Dim parts() As String = sortExpression.Trim().Split(" "c)
        _property = GetType(T).GetProperty(parts(0))
        _descending = parts.Length > 1 AndAlso parts(parts.Length - 1).Equals("desc", StringComparison.OrdinalIgnoreCase)
    End Sub

    Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
        Dim result As Integer = Comparer.Default.Compare(_property.GetValue(x, Nothing), _property.GetValue(y, Nothing))
        Return If(_descending, -result, result)
    End Function

End Class
