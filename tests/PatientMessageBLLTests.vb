Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

''' <summary>
''' Saving, listing and cancelling messages of sample patient P0001. Each test works in a hospital
''' code of its own, so that no test sees another's rows.
''' </summary>
Public Class PatientMessageBLLTests
    ''' <summary>
    ''' Shared by the helpers below, which all work on patient P0001.
    ''' </summary>
    Private ReadOnly bll As New PatientMessageBLL

    ''' <summary>
    ''' PM_SLNO stays 0, so each call inserts a message; any removed value other than "N" sets
    ''' blockRemoval and takes the branch that lifts the block.
    ''' </summary>
    Private Function Save(ByVal ho As String, ByVal text As String, Optional ByVal alert As String = "N",
                          Optional ByVal block As String = "N", Optional ByVal removed As String = "N",
                          Optional ByVal previous As String = Nothing) As Boolean
        Return bll.SaveEditMessage(New PatientMessageDto With {.PT_NO = "P0001", .MH_CODE = ho, .SUBJECT = text,
            .PMC_PRIORITY = "L", .PMC_STATUS = "Y", .US_CODE = "U01", .alertreceived = alert, .blockactivation = block,
            .blockRemoval = removed <> "N", .previousBlkMsg = previous, .blockRemoved = removed})
    End Function

    ''' <summary>
    ''' The update must match serial, patient and hospital together, so a wrong hospital writes no
    ''' row and the result is False.
    ''' </summary>
    Private Function Cancel(ByVal ho As String, ByVal slno As Integer) As Boolean
        Return bll.SaveEditMessage(New PatientMessageDto With {.PM_SLNO = slno, .PMC_STATUS = "N", .PT_NO = "P0001",
            .MODI_USERCODE = "U01", .MH_CODE = ho})
    End Function

    ''' <summary>
    ''' The hospital is appended after the status condition, so the filter text starts with " and ".
    ''' </summary>
    Private Function Messages(ByVal ho As String, Optional ByVal count As Integer = 20) As DataTable
        Return bll.GetPtMessageDT("P0001", count, " and MH_CODE='" & ho & "' ")
    End Function

    Private Function Subjects(ByVal dt As DataTable) As IEnumerable(Of String)
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("PMC_SUBJECT")))
    End Function

    Private Function Block(ByVal ho As String) As DataTable
        ' Here the filter follows an AND already in the query, so it has no leading "and".
        Return bll.GetPatientBlockData("P0001", "PTC_MHCODE = '" & ho & "'")
    End Function

    <Fact>
    Public Sub PlainMessageIsListedWithItsWriterAndSetsNoBlock()
        Assert.True(Save("S-PLAIN", "It's plain"))
        Dim row = Messages("S-PLAIN").Rows(0)
        Assert.Equal("It's plain", row("PMC_SUBJECT"))
        ' The writer's name comes from the LEFT JOIN of users on US_CODE.
        Assert.Equal("Asha Menon", row("USC_NAME"))
        ' The query formats MsgDate as DD/MM/YYYY, which matches "dd/MM/yyyy" here.
        Assert.Equal(Date.Now.ToString("dd/MM/yyyy"), row("MsgDate"))
        Assert.Equal({"N", "N", "N"}, {row("PMC_SHOWALERT"), row("PMC_BLOCKACTIVITY"), row("PMC_BLOCKREMOVED")})
        Assert.Equal(0, Block("S-PLAIN").Rows.Count)
    End Sub

    <Fact>
    Public Sub AlertThenBlockSetThePatientsRowForTheHospital()
        Assert.True(Save("S-ALERT", "Allergic to penicillin", alert:="Y"))
        ' The first save inserts the row for patient and hospital, with PTC_STOP taken from
        ' blockactivation, "N".
        Dim row = Block("S-ALERT").Rows(0)
        Assert.Equal({"N", "Allergic to penicillin", "N"}, {row("PTC_STOP"), row("PTC_DESC"), row("PTC_PTMERGE")})

        Assert.True(Save("S-ALERT", "Dues pending", block:="Y"))
        ' The second save conflicts on patient and hospital, so the same single row is updated to
        ' "Y" and to the new text.
        row = Block("S-ALERT").Rows(0)
        Assert.Equal({"Y", "Dues pending"}, {row("PTC_STOP"), row("PTC_DESC")})
        Assert.Equal("Y", Messages("S-ALERT").Rows(0)("PMC_BLOCKACTIVITY"))
    End Sub

    <Fact>
    Public Sub LiftingABlockRemovesItAndRecordsItsHistory()
        Save("S-LIFT", "Dues pending", block:="Y")
        ' removed "B" sets blockRemoval, so the block row is deleted and previous becomes PBH_DESC
        ' in the history.
        Assert.True(Save("S-LIFT", "Dues paid", removed:="B", previous:="Dues pending"))
        Assert.Equal(0, Block("S-LIFT").Rows.Count)
        Assert.Equal("B", Messages("S-LIFT").Rows(0)("PMC_BLOCKREMOVED"))
        Dim history = Db.Fill("SELECT PBH_DESC, PBH_REMOVED, US_CODE FROM patient_block_history WHERE PBH_MHCODE = @p0", "S-LIFT")
        ' ItemArray follows the column order of the SELECT.
        Assert.Equal({"Dues pending", "B", "U01"}, history.Rows(0).ItemArray)
    End Sub

    <Fact>
    Public Sub CancelTakesTheMessageOffTheListOnlyInItsOwnHospital()
        Save("S-CANCEL", "first")
        Save("S-CANCEL", "second")
        ' Rows are ordered by descending serial, so Rows(0) is "second".
        Dim slno = CInt(Messages("S-CANCEL").Rows(0)("PMN_SLNO"))
        ' No row matches under another hospital, so nothing is written and the message stays
        ' active.
        Assert.False(Cancel("S-ELSEWHERE", slno))
        Assert.True(Cancel("S-CANCEL", slno))
        ' The cancelled message now has status "N", and the list takes only status "Y".
        Assert.Equal({"first"}, Subjects(Messages("S-CANCEL")))
    End Sub

    <Fact>
    Public Sub ListIsNewestFirstUpToCountAndOfTheGivenHospitalOnly()
        Save("L-COUNT", "one")
        Save("L-COUNT", "two")
        Save("L-COUNT", "three")
        Save("L-OTHER", "elsewhere")
        ' LIMIT 2 on the descending serial keeps the two newest, newest first.
        Assert.Equal({"three", "two"}, Subjects(Messages("L-COUNT", 2)))
        Assert.Equal({"elsewhere"}, Subjects(Messages("L-OTHER")))
    End Sub
End Class
