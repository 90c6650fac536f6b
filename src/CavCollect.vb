Option Strict Off
Option Explicit On


Public Class CavCollect

    ''' <summary>
    ''' This is a Visual Basic Collection: positions start at 1, and keys must be unique and are
    ''' compared without regard to case.
    ''' </summary>
    Private mCol As Collection

    ''' <summary>
    ''' An empty key adds the member without a key, so it can then be reached only by position; a
    ''' key already present makes Add throw instead of replacing the old member.
    ''' </summary>
    Public Sub Add(ByRef objNewMember As CavityInfo, Optional ByRef sKey As String = "")
        'add the member to the collection by calling the
        'collection's Add method
        If Len(sKey) = 0 Then
            mCol.Add(objNewMember)
        Else
            mCol.Add(objNewMember, sKey)
        End If
    End Sub

    ''' <summary>
    ''' A number looks up by position and a string by key, so Item(1) is the first member; an
    ''' unknown key or a position outside 1 to Count throws.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CavityInfo
        Get
            ' used when referencing an element in the collection
            'vntIndexKey contains either the Index or Key to the collection,
            'this is why it is declared as an Object
            'Syntax: foo = x.Item(xyz) or foo = x.Item(5)
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            'used when retrieving the number of elements in the
            'collection. Syntax: Debug.Print x.Count
            Count = mCol.Count()
        End Get
    End Property

    ''' <summary>
    ''' Removing by position shifts every later member down by one, so loops that remove should run
    ''' from Count down to 1.
    ''' </summary>
    Public Sub Remove(ByRef vntIndexKey As Object)
        'used when removing an element from the collection
        'vntIndexKey contains either the Index or Key, which is why
        'it is declared as an Object
        'Syntax: x.Remove(xyz)
        mCol.Remove(vntIndexKey)
    End Sub

    ''' <summary>
    ''' A new CavCollect is empty, with Count 0.
    ''' </summary>
    Public Sub New()
        mCol = New Collection
    End Sub

End Class
