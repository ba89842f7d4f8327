' Extends List with name-based lookup, replacement, membership and sorting for named objects, but
' raises no change events. Name lookups all go through the shadowed IndexOf, which compares names
' case-insensitively, while SortByName orders them with a case-sensitive culture comparison.
Imports System.Collections.Generic

Namespace Collections.Generic

    Public Class NamedList(Of T As INamedObject)
        Inherits List(Of T)

        Private Class NameComparer
            Inherits Comparer(Of T)

#Region "Methods"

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
                Dim found As T = FindByName(name)
                If Not (found Is Nothing) Then
                    ' Assignment goes through the List indexer, so no event is raised; an unknown
                    ' name leaves the list unchanged.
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
            ' List.Sort is unstable, so items whose names compare equal may end up in either
            ' order.
            Sort(New NameComparer())
        End Sub


        Public Function Contains(ByVal name As String) As Boolean
            Return (Me.IndexOf(name) >= 0)
        End Function

        ' Constructors
        Public Sub New(ByVal collection As IList(Of T))
            For Each item As T In collection
                MyBase.Add(item)
            Next
        End Sub


        Public Sub New()
        End Sub

        Public Overridable Shadows Function ToArray() As T()
            ' Returns a new array copied from the list, so changing the array does not change the
            ' list.
            Return MyBase.ToArray()
        End Function

        Public Overridable Shadows Function ToArray(Of S As T)() As S()
            Dim items As New NamedList(Of S)()
            For i As Integer = 0 To Me.Count - 1
                If TypeOf Me(i) Is S Then
                    items.Add(DirectCast(Me(i), S))
                End If
            Next
            ' This calls NamedList(Of S).ToArray, which yields a plain copy of the filtered items.
            Return items.ToArray()
        End Function

        'should behave case-insensitively
        Public Shadows Function IndexOf(ByVal name As String) As Integer
            'check empty list
            If Me.Count = 0 OrElse name = "" Then
                Return -1
            End If

            For i As Integer = 0 To Me.Count - 1
                'empty slots
                If Me.Item(i) Is Nothing Then
                    Continue For
                End If

                If Me.Item(i).Name.ToUpper() = name.ToUpper() Then
                    Return i
                End If
            Next

            Return -1
        End Function

    End Class
End Namespace
