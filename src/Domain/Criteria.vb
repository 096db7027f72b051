Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Conditions of a search: each Add is one "field operator value" test, and the tests are joined
    ''' by AND. Field and operator come from code; the value is passed as a parameter.
    ''' </summary>
    Public Class Criteria
        Friend ReadOnly Items As New List(Of Tuple(Of String, String, Object))

        Public Sub Add(ByVal field As String, ByVal [operator] As String, ByVal value As Object)
            Items.Add(Tuple.Create(field, [operator], value))
        End Sub
    End Class
End Namespace
