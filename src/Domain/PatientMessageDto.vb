Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' A patient message to write: a new one when PM_SLNO is 0, else the change of status of message
    ''' PM_SLNO. The flags are "Y" or "N"; blockRemoved is "A" or "B" when the message lifts an alert
    ''' or a block, else "N".
    ''' </summary>
    Public Class PatientMessageDto
        Public Property PM_SLNO As Integer
        Public Property PT_NO As String
        Public Property MH_CODE As String
        Public Property SUBJECT As String
        Public Property PMC_PRIORITY As String
        Public Property PMC_STATUS As String
        Public Property US_CODE As String
        Public Property MODI_USERCODE As String
        Public Property alertreceived As String
        Public Property blockactivation As String
        Public Property blockRemoval As Boolean
        Public Property previousBlkMsg As String
        Public Property blockRemoved As String
    End Class
End Namespace
