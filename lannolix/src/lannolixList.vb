''' <summary>
''' Extends List(Of T) so that adding or removing through this type raises ItemAdded or ItemRemoved
''' after the base list has changed. Only Add passes the item itself; AddRange and every removal
''' pass Nothing, so handlers must re-read the list. These members hide rather than override, so
''' calls made through a List(Of T) reference raise no event.
''' </summary>
Public Class LannolixList(Of T)
    Inherits List(Of T)

    Event ItemAdded(sender As Object, item As Object)
    Event ItemRemoved(sender As Object, item As Object)

    Public Sub Add(ByVal item As T)
        MyBase.Add(item)
        RaiseEvent ItemAdded(Me, item)
    End Sub

    Public Overloads Sub AddRange(collection As System.Collections.Generic.IEnumerable(Of T))
        MyBase.AddRange(collection)
        RaiseEvent ItemAdded(Me, Nothing)
    End Sub

    Public Overloads Sub Remove(ByVal item As T)
        MyBase.Remove(item)
        RaiseEvent ItemRemoved(Me, Nothing)
    End Sub

    Public Overloads Sub RemoveAt(index As Integer)
        MyBase.RemoveAt(index)
        RaiseEvent ItemRemoved(Me, Nothing)
    End Sub

    Public Overloads Sub RemoveAll(ByVal match As Predicate(Of T))
        MyBase.RemoveAll(match)
        RaiseEvent ItemRemoved(Me, Nothing)
    End Sub

    Public Overloads Sub Clear()
        MyBase.Clear()
        RaiseEvent ItemRemoved(Me, Nothing)
    End Sub
End Class
