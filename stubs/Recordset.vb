' Stand-in for the ADO recordset (ADODB.Recordset), a Windows COM component that can't be had here:
' it holds the current record, and Fields(i) reads the value of field i.
Namespace ADODB
    Public Class Recordset
        Private ReadOnly values As Object()

        Public Sub New(ParamArray values As Object())
            Me.values = values
        End Sub

        Public ReadOnly Property Fields(index As Integer) As Object
            Get
                Return values(index)
            End Get
        End Property
    End Class
End Namespace
