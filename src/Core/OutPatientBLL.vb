Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Out-patient business logic. The messages screen creates one and calls nothing on it.
    ''' </summary>
    Public Class OutPatientBLL
    End Class
End Namespace
