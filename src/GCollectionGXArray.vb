' Typed wrapper around a Visual Basic Collection that holds only GXArray items, reachable by
' 1-based position or by string key. Enumeration, copying and synchronization pass straight to the
' inner collection, while lookups cast each stored object back to GXArray. FindItem and ExistItem
' turn the exception raised for an unknown key into Nothing or False, while the indexers and
' Remove let it propagate.
Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility


Public Class GCollectionGXArray
    Implements IEnumerable
    Implements System.Collections.ICollection
    Private coll As New Collection
    Public Sub Add(ByVal Value As GXArray, Optional ByVal Key As String = vbNullString, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        coll.Add(Value, Key, Before, After)
    End Sub
    Public Sub Remove(ByVal Key As String)
        coll.Remove(Key)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        coll.Remove(Index)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As GXArray
        Get
            ' Index is 1-based, as in the wrapped Collection, so Item(1) is the first element
            ' added (unless Before or After placed one earlier).
            Item = CType(coll.Item(Index), GXArray)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Key As String) As GXArray

        Get
            Item = CType(coll.Item(Key), GXArray)
        End Get

    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return coll.GetEnumerator()
    End Function

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        CType(coll, System.Collections.ICollection).CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return coll.Count()
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            IsSynchronized = CType(coll, System.Collections.ICollection).IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            SyncRoot = CType(coll, System.Collections.ICollection).SyncRoot
        End Get
    End Property

    Public Function Contains(ByVal value As GXArray) As Boolean
        Contains = CType(coll, System.Collections.IList).Contains(value)

    End Function

    Public Function IndexOf(ByVal value As GXArray) As Integer
        ' IList.IndexOf is 0-based and returns -1 when absent; adding 1 makes the result match the
        ' 1-based Item(Index), so the second item gives 2 and a missing one gives 0.
        IndexOf = CType(coll, System.Collections.IList).IndexOf(value) + 1

    End Function

    Public Function FindItem(ByVal key As String) As GXArray

        Try
            FindItem = CType(coll.Item(key), GXArray)
        Catch
            Return Nothing
        End Try

    End Function

    Public Function ExistItem(ByVal key As String) As Boolean
        Dim O As Object
        Try
            ' Collection.Item throws for an unknown key, so reaching the next line proves the key
            ' exists.
            O = coll.Item(key)
            Return True
        Catch
            Return False
        End Try

    End Function

End Class
