Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

''' <summary>Finding patients by criteria, against the sample patients of stubs/sample.sql.</summary>
Public Class PatientBLLTests
    <Fact>
    Public Sub EachCriterionNarrowsTheSearch()
        Dim cri As New Criteria
        ' Each Add becomes "field operator @pN" with the value passed as a parameter, so this runs
        ' WHERE PtNo = @p0.
        cri.Add("PtNo", "=", "P0001")
        Dim dt = New PatientBLL().RetrieveAsDt(cri)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("John Mathew", dt.Rows(0)("PtFullName"))
        Assert.Equal("45", dt.Rows(0)("PtAge"))

        cri = New Criteria
        ' The two tests are joined by AND, so only male patients other than P0001 remain; in the
        ' sample data that is P0003 alone.
        cri.Add("PtNo", "<>", "P0001")
        cri.Add("PtGender", "=", "Male")
        dt = New PatientBLL().RetrieveAsDt(cri)
        Assert.Equal({"P0003"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("PtNo"))))
    End Sub
End Class
