' Stand-in for the Visual Basic 6 ListBox control (VB.ListBox), a Windows component that can't be
' had here: it keeps the items and which of them are selected, and draws nothing.
Namespace VB
    Public Class ListBox
        Private ReadOnly items As New List(Of String)
        Private ReadOnly selections As New List(Of Boolean)

        Public ReadOnly Property ListCount As Integer
            Get
                Return items.Count
            End Get
        End Property

        Public ReadOnly Property List(index As Integer) As String
            Get
                Return items(index)
            End Get
        End Property

        Public Property Selected(index As Integer) As Boolean
            Get
                Return selections(index)
            End Get
            Set(value As Boolean)
                selections(index) = value
            End Set
        End Property

        Public Sub AddItem(item As String)
            items.Add(item)
            selections.Add(False)
        End Sub

        Public Sub RemoveItem(index As Integer)
            items.RemoveAt(index)
            selections.RemoveAt(index)
        End Sub
    End Class
End Namespace
