Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Patients as the registration keeps them, with PtAge, in whole years as text, from the date of
    ''' birth.
    ''' </summary>
    Public Class PatientBLL
        Private Const PatientSql As String =
            "SELECT * FROM (SELECT PtNo, PtFullName, date_part('year', age(PtDob))::int::text AS PtAge, PtGender," &
            " PtMobile, PtPhone, PtAddress1, PtAddress2, PtAddress3 FROM patients) p"

        ''' <summary>The patients that meet every condition of the criteria.</summary>
        Public Function RetrieveAsDt(ByVal cri As Criteria) As DataTable
            Dim conditions As New List(Of String)
            Dim parameters As New List(Of Object)
            For Each item In cri.Items
                Dim name As String = "p" & conditions.Count
                conditions.Add(item.Item1 & " " & item.Item2 & " @" & name)
                parameters.Add(name)
                parameters.Add(item.Item3)
            Next
            Dim sql As String = PatientSql
            If conditions.Count > 0 Then sql &= " WHERE " & String.Join(" AND ", conditions)
            Return Fill(sql, parameters.ToArray())
        End Function
    End Class
End Namespace
