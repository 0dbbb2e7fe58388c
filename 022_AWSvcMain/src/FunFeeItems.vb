''' <summary>
''' Keeps an ordered list of FunFeeItem objects in an ArrayList. Count, the default Item indexer,
''' Add, Insert, Remove and RemoveAll forward directly to that list, so indexes are zero-based and
''' an out-of-range index raises the ArrayList's ArgumentOutOfRangeException.
''' </summary>
Public Class FunFeeItems
    Inherits CalvoBex.SysBaseCargo

    Private oFeeItems As New ArrayList

    Public ReadOnly Property Count() As Integer
        Get
            Count = oFeeItems.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal lKey As Integer) As FunFeeItem
        Get
            Item = oFeeItems.Item(lKey)
        End Get
    End Property

    Public Sub Add(ByRef Item As FunFeeItem)
        oFeeItems.Add(Item)
    End Sub

    Public Sub Remove(ByVal lKey As Integer)
        oFeeItems.RemoveAt(lKey)
    End Sub

    Public Sub RemoveAll()
        oFeeItems.Clear()
    End Sub

    Public Sub Insert(ByVal index As Integer, ByRef Item As FunFeeItem)
        oFeeItems.Insert(index, Item)
    End Sub

End Class
