' Keeps named objects in a Collection so they can be found, replaced, tested and sorted by name.
' It raises ItemAdded or ItemRemoved after the base collection inserts, replaces or removes an
' item. Every name-based member goes through IndexOf, which matches names case-insensitively,
' while sorting compares names case-sensitively.
Imports System.Collections.ObjectModel

Namespace Collections.Generic

    Public Class NamedCollection(Of T As INamedObject)
        Inherits Collection(Of T)

        Private Class NameComparer
            Inherits Comparer(Of T)

#Region "Methods"

            ''' <summary>
            ''' String.Compare is case-sensitive and culture-aware, so "apple" and "Apple" sort
            ''' apart even though IndexOf treats them as one name.
            ''' </summary>
            Public Overrides Function Compare(ByVal x As T, ByVal y As T) As Integer
                Return String.Compare(x.Name, y.Name)
            End Function

#End Region

        End Class

#Region "Methods"

        ' Properties

        Default Public Overloads Property Item(ByVal name As String) As T
            Get
                Return FindByName(name)
            End Get
            Set(ByVal value As T)
                ' An unknown name leaves the collection unchanged rather than appending; a match
                ' is replaced through the integer indexer, which raises ItemAdded with that index.
                Dim found As T = FindByName(name)
                If Not (found Is Nothing) Then
                    Me(IndexOf(name)) = value
                End If
            End Set
        End Property
#End Region


        ' Methods
        Public Function FindByName(ByVal name As String) As T
            Dim index As Integer = IndexOf(name)
            If index >= 0 Then
                Return Item(index)
            End If

            Return Nothing
        End Function

        Public Sub SortByName()
            Dim items As T() = ToArray()
            Array.Sort(Of T)(items, New NameComparer())
            ' ClearItems is not overridden, so clearing raises no ItemRemoved, while each Add
            ' below passes through InsertItem and raises ItemAdded at the item's sorted position.
            MyBase.Clear()
            Dim i As Integer
            For i = 0 To items.Length - 1
                MyBase.Add(items(i))
            Next i
        End Sub

        ' Events
        Public Event ItemAdded(ByVal sender As Object, ByVal e As ItemEventArgs(Of T))

        Public Event ItemRemoved(ByVal sender As Object, ByVal e As ItemEventArgs(Of T))

        Public Function Contains(ByVal name As String) As Boolean
            Return (Me.IndexOf(name) >= 0)
        End Function

        ' Constructors
        Public Sub New(ByVal collection As IList(Of T))
            For Each item As T In collection
                MyBase.Add(item)
            Next
        End Sub

        'should behave case-insensitively
        Public Function IndexOf(ByVal name As String) As Integer
            'check empty list
            If Me.Count = 0 OrElse name = "" Then
                Return -1
            End If

            For i As Integer = 0 To Me.Count - 1
                'empty slots
                If Me.Item(i) Is Nothing Then
                    Continue For
                End If

                ' The first match in list order wins; with names "Alpha" and "beta",
                ' IndexOf("BETA") compares "BETA" with "BETA" and returns 1.
                If Me.Item(i).Name.ToUpper() = name.ToUpper() Then
                    Return i
                End If
            Next

            Return -1
        End Function

        Public Sub New()
        End Sub

        Public Overridable Function ToArray() As T()
            Return New ArrayList(Me).ToArray(GetType(T))
        End Function

        Public Overridable Function ToArray(Of S As T)() As S()
            Dim items As New NamedList(Of S)()
            For i As Integer = 0 To Me.Count - 1
                ' Null entries fail the TypeOf test and are skipped, keeping original order.
                If TypeOf Me(i) Is S Then
                    items.Add(DirectCast(Me(i), S))
                End If
            Next
            Return items.ToArray()
        End Function

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As T)
            MyBase.SetItem(index, item)
            RaiseEvent ItemAdded(Me, New ItemEventArgs(Of T)(item, index))
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.InsertItem(index, item)
            RaiseEvent ItemAdded(Me, New ItemEventArgs(Of T)(item, index))
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            ' The item is read before removal so the event can report the removed object with the
            ' index it occupied.
            Dim e As T = MyBase.Item(index)
            MyBase.RemoveItem(index)
            RaiseEvent ItemRemoved(Me, New ItemEventArgs(Of T)(e, index))
        End Sub

    End Class
End Namespace
