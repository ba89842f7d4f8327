' Carries an item together with its position so collection change events can report both what was
' added or removed and where it sat.
Namespace Collections.Generic

    Public Class ItemEventArgs(Of T)
        Inherits EventArgs

        Public ReadOnly Property Item() As T
            Get
                Return [_item]
            End Get
        End Property
        Private [_item] As T

        Public ReadOnly Property Index() As Integer
            Get
                Return [_index]
            End Get
        End Property
        Private [_index] As Integer

        Public Sub New(ByVal item As T, ByVal index As Integer)
            Me.[_item] = item
            Me.[_index] = index
        End Sub

    End Class


End Namespace
