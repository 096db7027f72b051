Imports System.Text.RegularExpressions
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

''' <summary>
''' The jobs of the page, through nginx, fastcgi-mono-server4 and the page as ./run.sh serves them,
''' on the sample patients and users of stubs/sample.sql. Each test signs in at a hospital code of
''' its own, so that no test sees another's messages.
''' </summary>
Public Class PageTests
    ''' <summary>
    ''' Counts the matches of pattern as a regular expression, so a "." in a pattern such as
    ''' "alertMsg.png" matches any character.
    ''' </summary>
    Private Shared Function Count(ByVal text As String, ByVal pattern As String) As Integer
        Return Regex.Matches(text, pattern).Count
    End Function

    <Fact>
    Public Sub OpeningThePageSignedOutGoesToTheSignIn()
        ' A Browser made without a user never signs in and follows no redirect, so the response is
        ' the 302 that CheckSession sends for a session without UserCode.
        Using response = New Browser().Request(Browser.PagePath & "?Pt_No=P0001")
            Assert.Equal(302, CInt(response.StatusCode))
            ' The raw URL is encoded by HttpUtility.UrlEncode, which writes lowercase escapes: "/"
            ' becomes "%2f", "?" "%3f" and "=" "%3d".
            Assert.Equal("/Login.aspx?ReturnUrl=%2fCommon%2fPatientMessages.aspx%3fPt_No%3dP0001", response.Headers("Location"))
        End Using
    End Sub

    <Fact>
    Public Sub OpeningThePageShowsThePatientAndTheBlockAtTheHospital()
        ' Signing in stores U01 and H1 in the session cookie before the page opens, so the page
        ' reads its block state for hospital H1.
        Dim user As New Browser("U01", "H1")
        Dim html = user.Open("P0001")
        Assert.Contains("<label id=""lblPatientID"">P0001</label>", html)
        Assert.Contains("<label id=""lblName"">John Mathew</label>", html)
        Assert.Contains("<label id=""lblAgeGender"">45/Male</label>", html)
        Assert.Contains("<label id=""lblContacts"">9800000001 ,0484000001</label>", html)
        Assert.Contains("<label id=""lblAddress"">12 Park Road ,Kadavanthra ,Kochi</label>", html)
        ' An empty hdnBlk means the page holds neither an alert ("A") nor a block ("B") for P0001
        ' at H1.
        Assert.Equal("", Browser.Hidden(html, "hdnBlk"))

        html = user.Open("P0002")
        ' For P0002 the contact and address labels are still rendered, but hidden, so only their
        ' opening tags are checked.
        Assert.Contains("<label id=""lblContacts"" style=""display:none;"">", html)
        Assert.Contains("<label id=""lblAddress"" style=""display:none;"">", html)

        html = user.Open("P0003")
        Assert.Contains("<label id=""lblContacts"">0484000003</label>", html)
        Assert.Contains("<label id=""lblAddress"">Vyttila</label>", html)
        ' P0003 is blocked at H1 and marked as merged, so the sample data must hold a
        ' patient_blocks row for it at that hospital.
        Assert.Equal("B", Browser.Hidden(html, "hdnBlk"))
        Assert.Equal("Merged with P0001 <use P0001>", Browser.Hidden(html, "hdnBlkMsg"))
        Assert.Equal("Y", Browser.Hidden(html, "hdnMerged"))
        ' The span holds the HTML-encoded description, while Hidden decodes the value attribute,
        ' so the hidden field equals the raw text with its angle brackets.
        Assert.Contains(">Merged with P0001 &lt;use P0001&gt;</span>", html)
    End Sub

    <Fact>
    Public Sub ListGroupsByDateAndOffersCancelOnlyForTheUsersNewestWithoutBlock()
        Dim bll As New PatientMessageBLL
        ' The older message is written through the business layer as U02, so the list has a second
        ' writer whose message this user may not cancel.
        bll.SaveEditMessage(New PatientMessageDto With {.PT_NO = "P0001", .MH_CODE = "W-LIST", .SUBJECT = "Older & <b>",
            .PMC_PRIORITY = "H", .PMC_STATUS = "Y", .US_CODE = "U02", .alertreceived = "N", .blockactivation = "N", .blockRemoved = "N"})
        ' Moving every W-LIST message back one day puts the next save on another date, which gives
        ' two date groups; the returned table of this UPDATE is not used.
        Db.Fill("UPDATE patient_messages SET PMD_DATE = PMD_DATE - interval '1 day' WHERE MH_CODE = @p0", "W-LIST")
        Dim user As New Browser("U01", "W-LIST")
        user.Save("P0001", "Newer")

        Dim list = user.List("P0001", "W-LIST")
        Assert.Equal(2, Count(list, "class='MsgDate'"))
        ' Today's group comes before yesterday's, so the list runs newest first.
        Assert.True(list.IndexOf(Date.Today.ToString("dd/MM/yyyy")) < list.IndexOf(Date.Today.AddDays(-1).ToString("dd/MM/yyyy")))
        Assert.Contains("Older &amp; &lt;b&gt;", list)
        Assert.Contains("Ravi Pillai", list)
        ' Only the older message has priority H, because Save sends cmbPriority=L unless a field
        ' sets it, so exactly one image of this name is expected.
        Assert.Equal(1, Count(list, "src='../img/Priority03.png'"))
        Assert.Equal(1, Count(list, "class='MsgCancel'"))
        ' Cancel is offered once, on U01's newer message, and it comes before the older one.
        Assert.True(list.IndexOf("MsgCancel") < list.IndexOf("Older"))

        ' U02 wrote only the older message, so U02 gets no cancel at all.
        Assert.Equal(0, Count(New Browser("U02", "W-LIST").List("P0001", "W-LIST"), "MsgCancel"))
        user.Save("P0001", "Alert", "chkalert=on")
        ' U01's newest message now carries an alert, and the plain one is no longer the newest, so
        ' no cancel is offered.
        Assert.Equal(0, Count(user.List("P0001", "W-LIST"), "MsgCancel"))
        Assert.Contains("No Messages Found !", user.List("P0002", "W-LIST"))
    End Sub

    <Fact>
    Public Sub SavingStoresTheMessageWithItsOptions()
        Dim user As New Browser("U01", "W-SAVE")
        ' A successful save answers with a script that clicks the refresh button.
        Assert.Contains("$('#btnRefresh').click();", user.Save("P0001", "It's plain", "cmbPriority=H"))
        ' The filter is appended after the status condition, so it must begin with " and "; count
        ' 1 keeps only the newest row.
        Dim row = New PatientMessageBLL().GetPtMessageDT("P0001", 1, " and MH_CODE='W-SAVE' ").Rows(0)
        Assert.Equal({"It's plain", "H", "N", "N"}, {row("PMC_SUBJECT"), row("PMC_PRIORITY"), row("PMC_SHOWALERT"), row("PMC_BLOCKACTIVITY")})
        Assert.Equal("", Browser.Hidden(user.Open("P0001"), "hdnBlk"))

        ' Alert gives "A", then block replaces it with "B" in the same row, then chkRemove deletes
        ' the row and the field is empty again.
        user.Save("P0001", "Allergic", "chkalert=on")
        Assert.Equal("A", Browser.Hidden(user.Open("P0001"), "hdnBlk"))
        user.Save("P0001", "Dues pending", "chkblock=on")
        Assert.Equal("B", Browser.Hidden(user.Open("P0001"), "hdnBlk"))
        user.Save("P0001", "Dues paid", "chkRemove=on")
        Assert.Equal("", Browser.Hidden(user.Open("P0001"), "hdnBlk"))
        Dim list = user.List("P0001", "W-SAVE")
        Assert.Equal(1, Count(list, "alertMsg.png"))
        Assert.Equal(1, Count(list, "Block.png"))

        ' Text of blanks only is refused with a warning and is not stored, so just the four
        ' earlier messages are listed.
        Assert.Contains("ShowError('Warning','Please enter any text')", user.Save("P0001", "  "))
        Assert.Equal(4, Count(user.List("P0001", "W-SAVE"), "class='MsgShow'"))
    End Sub

    <Fact>
    Public Sub CancellingTakesTheMessageOffTheList()
        Dim user As New Browser("U01", "W-CANCEL")
        user.Save("P0001", "To be cancelled")
        ' The serial number is read from the first data-Slno attribute, and this message is the
        ' only one at W-CANCEL.
        Dim slno = Regex.Match(user.List("P0001", "W-CANCEL"), "data-Slno='(\d+)'").Groups(1).Value
        ' The page method answers "S" in the "d" of its JSON when the cancel succeeds.
        Assert.Equal("S", user.Method("P0001", "DeleteMessage", "{""Slno"":""" & slno & """,""PatientId"":""P0001""}").Value)
        Assert.Contains("No Messages Found !", user.List("P0001", "W-CANCEL"))
    End Sub
End Class
