' Stand-in for the MSFlexGrid ActiveX control (MSFlexGridLib.MSFlexGrid), a Windows component that
' can't be had here: it keeps the grid's rows of text, and draws nothing.
Namespace MSFlexGridLib
    Public Class MSFlexGrid
        Private ReadOnly items As New List(Of String)

        Public Property Rows As Integer
            Get
                Return items.Count
            End Get
            Set(value As Integer)
                While items.Count > value
                    items.RemoveAt(items.Count - 1)
                End While
                While items.Count < value
                    items.Add("")
                End While
            End Set
        End Property

        ' A tab in the item separates its cells.
        Public Sub AddItem(item As String)
            items.Add(item)
        End Sub

        ' Empties every cell and keeps the rows.
        Public Sub Clear()
            For row As Integer = 0 To items.Count - 1
                items(row) = ""
            Next
        End Sub

        Public ReadOnly Property TextMatrix(row As Integer, col As Integer) As String
            Get
                Return Split(items(row), vbTab)(col)
            End Get
        End Property
    End Class
End Namespace
