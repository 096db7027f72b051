Imports System.Web
Imports System.Web.UI
Imports System.Web.Services
Imports System.Data
Imports System.Text

Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Public Class Common_PatientMessages
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Loads the patient header and block state for the message page, saves new patient messages,
    ''' and serves two page methods that the browser calls for the message list and for cancelling a
    ''' message. On first load, Page_Load fills the header from the patient record and then calls
    ''' GetPatientBlockData. That method stores the block status and description in hidden fields.
    ''' On a later save, btnSave_ServerClick sends that description back as the previous block
    ''' message and then calls GetPatientBlockData again. FillPatientMessage returns the list as an
    ''' HTML fragment, and DeleteMessage marks one message inactive through the same save call that
    ''' posts new messages.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objGen As New GenFunction
        Dim objPatBLL As New PatientBLL
        Dim Dt As New DataTable
        If Not IsPostBack Then
            objGen.CheckSession()
            If Not IsNothing(Request("Pt_No")) AndAlso Request("Pt_No").Trim.Length > 0 Then
                ' Sets the hidden message count to 20 on first load, which is the same value a
                ' successful save resets it to.
                hidMsgCount.Value = 20
                Dim cri As New Criteria
                cri.Add("PtNo", "=", Request("Pt_No").Trim)
                Dt = objPatBLL.RetrieveAsDt(cri)
                ' When no patient row matches, the header labels stay unfilled, but focus and the
                ' block-data lookup below still run.
                If (Dt.Rows.Count > 0) Then
                    lblPatientID.InnerText = Request("Pt_No").Trim
                    lblName.InnerText = Dt.Rows(0)("PtFullName").ToString.Trim
                    ' Joins age and gender with a slash, so age 34 and gender M show as "34/M".
                    lblAgeGender.InnerText = Dt.Rows(0)("PtAge") + "/" + Dt.Rows(0)("PtGender")
                    ' Joins mobile and phone with " ," when both are present, shows either one
                    ' alone otherwise, and leaves the label empty when both are null.
                    If (Not IsDBNull(Dt.Rows(0)("PtMobile"))) Then
                        lblContacts.InnerText = Dt.Rows(0)("PtMobile")
                        If (Not IsDBNull(Dt.Rows(0)("PtPhone"))) Then
                            lblContacts.InnerText = lblContacts.InnerText + " ," + Dt.Rows(0)("PtPhone")
                        End If
                    Else
                        If (Not IsDBNull(Dt.Rows(0)("PtPhone"))) Then
                            lblContacts.InnerText = Dt.Rows(0)("PtPhone")
                        End If
                    End If
                    ' Hides the contacts element when no number was found, so no blank line is
                    ' shown.
                    If (Len(Trim(lblContacts.InnerText)) = 0) Then
                        lblContacts.Style.Add("display", "none")
                    End If
                    If (Not IsDBNull(Dt.Rows(0)("PtAddress1"))) Then
                        lblAddress.InnerText = Dt.Rows(0)("PtAddress1")
                        If (Not IsDBNull(Dt.Rows(0)("PtAddress2"))) Then
                            lblAddress.InnerText = lblAddress.InnerText + " ," + Dt.Rows(0)("PtAddress2")
                            If (Not IsDBNull(Dt.Rows(0)("PtAddress3"))) Then
                                lblAddress.InnerText = lblAddress.InnerText + " ," + Dt.Rows(0)("PtAddress3")
                            End If
                        Else
                            If (Not IsDBNull(Dt.Rows(0)("PtAddress3"))) Then
                                lblAddress.InnerText = lblAddress.InnerText + " ," + Dt.Rows(0)("PtAddress3")
                            End If
                        End If
                    Else
                        If (Not IsDBNull(Dt.Rows(0)("PtAddress2"))) Then
                            lblAddress.InnerText = Dt.Rows(0)("PtAddress2")
                            If (Not IsDBNull(Dt.Rows(0)("PtAddress3"))) Then
                                lblAddress.InnerText = lblAddress.InnerText + " ," + Dt.Rows(0)("PtAddress3")
                            End If
                        Else
                            If (Not IsDBNull(Dt.Rows(0)("PtAddress3"))) Then
                                lblAddress.InnerText = Dt.Rows(0)("PtAddress3")
                            End If
                        End If
                    End If
                    If (Len(Trim(lblAddress.InnerText)) = 0) Then
                        lblAddress.Style.Add("display", "none")
                    End If
                End If
                txtMsg.Focus()
                GetPatientBlockData()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the block status, block text and merge flag in hidden fields for the current patient
    ''' and the session's hospital code, and clears them when no block row exists.
    ''' </summary>
    Public Sub GetPatientBlockData()
        Dim objPatMsgBLL As New PatientMessageBLL
        Dim Dt As New DataTable
        Dt = objPatMsgBLL.GetPatientBlockData(Request("Pt_No").Trim, "PTC_MHCODE = '" & Session("HoCode") & "'")
        If (Dt.Rows.Count > 0) Then
            ' Sets "B" when PTC_STOP is "Y" and "A" for any other value, so an existing row always
            ' yields one of the two values and only a missing row yields an empty string.
            If (Dt.Rows(0)("PTC_STOP") = "Y") Then
                hdnBlk.Value = "B"
            Else
                hdnBlk.Value = "A"
            End If
            ' Keeps the block description in a hidden field so the next save can record it as the
            ' previous block message.
            hdnBlkMsg.Value = Dt.Rows(0)("PTC_DESC").Trim
            hdnMerged.Value = Dt.Rows(0)("PTC_PTMERGE")
            ' Shows the HTML-encoded description as a visible warning only for rows flagged as a
            ' merged patient.
            If (Dt.Rows(0)("PTC_PTMERGE") = "Y") Then
                lblWarningMessage.Text = HttpUtility.HtmlEncode(Dt.Rows(0)("PTC_DESC").ToString)
            Else
                lblWarningMessage.Text = ""
            End If
        Else
            hdnBlk.Value = ""
            hdnBlkMsg.Value = ""
            lblWarningMessage.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' When addScriptTag is true, wraps the script so it runs on document ready. The key joins a
    ''' timestamp to a random number, so blocks registered in the same second still get different
    ''' keys.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If (addScriptTag) Then
            Script = "$(document).ready(function() {   " + Script + "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, Date.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub

    ''' <summary>
    ''' Builds the message list as HTML for the given patient, message count and hospital code. It
    ''' returns a dictionary with a single "MainData" entry, or Nothing after logging any exception.
    ''' </summary>
    <WebMethod()>
    Public Shared Function FillPatientMessage(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim objPatMsgBLL As New PatientMessageBLL
        Dim Dt As New DataTable
        Dim Sb As New StringBuilder
        Dim objGen As New GenFunction
        Dim objPatMsgBLLLoc As New PatientMessageBLL
        Dim DtLoc As New DataTable
        Dim LastDate As String = ""
        Try
            ' Doubles single quotes in the hospital code before it is placed in the filter text.
            Dt = objPatMsgBLL.GetPtMessageDT(paramData("Pt_No"), CInt(paramData("MsgCount")), " and MH_CODE='" + Replace(paramData("MhCode"), "'", "''") + "' ")
            If Dt.Rows.Count > 0 Then
                ' Sorts a copy of the rows by serial number, highest first, so that dv(0) is the
                ' newest message. The loop below still walks the rows in their original order.
                Dim dv = Dt.Select("", "PMN_SLNO DESC")
                For Each row As DataRow In Dt.Rows
                    ' Writes a date header only when the date differs from the previous row's
                    ' date. Dates A, A, B therefore give two headers, with the first two messages
                    ' grouped under A.
                    If Not LastDate = row("MsgDate") Then
                        Sb.AppendLine(" <div class='MsgDate'>")
                        Sb.AppendLine("" & HttpUtility.HtmlEncode(row("MsgDate").ToString) & "</div>")
                        LastDate = row("MsgDate")
                    End If
                    Sb.AppendLine("<div class='MsgShow'>")
                    Sb.AppendLine("<div class='MsgText'>")
                    Sb.AppendLine("" & HttpUtility.HtmlEncode(row("PMC_SUBJECT").ToString) & "")
                    Sb.AppendLine("</div>")
                    Sb.AppendLine("<div class='MsgRightInfo'>")
                    ' Offers a cancel icon only when four things hold: the message belongs to the
                    ' logged-in user, it has the highest serial number, the patient has no block
                    ' row for this hospital, and its block-removed flag is "N".
                    If HttpContext.Current.Session("UserCode").ToString.Trim = row("US_CODE") Then

                        If dv(0)("PMN_SLNO") = row("PMN_SLNO") Then ' Only for Latest Msgs of logged User 
                            DtLoc = objPatMsgBLLLoc.GetPatientBlockData(paramData("Pt_No").Trim, "PTC_MHCODE = '" + Replace(paramData("MhCode"), "'", "''") + "'")
                            If DtLoc.Rows.Count = 0 AndAlso row("PMC_BLOCKREMOVED") = "N" Then
                                ' Carries the serial number in data-Slno, which is the value
                                ' DeleteMessage expects.
                                Sb.AppendLine("<img class='MsgCancel' title='Cancel Message'  data-Slno='" & row("PMN_SLNO") & "' src='../img/whiteclose.png' />")
                            End If
                        End If
                    End If
                    ' Adds an indicator icon for high priority, for show-as-alert and for
                    ' block-transactions, each set independently from its own flag.
                    If (row("PMC_PRIORITY") = "H") Then
                        Sb.AppendLine("<img TITLE='High Priority' src='../img/Priority03.png' />")
                    End If
                    If (row("PMC_SHOWALERT") = "Y") Then
                        Sb.AppendLine("<img TITLE='Show Message as Alert' src='../img/alertMsg.png' />")
                    End If
                    If (row("PMC_BLOCKACTIVITY") = "Y") Then
                        Sb.AppendLine("<img TITLE='Block Transactions' src='../img/Block.png' />")
                    End If
                    Sb.AppendLine("<span class='MsgTime'>")
                    Sb.AppendLine("" + HttpUtility.HtmlEncode(row("MsgTime").ToString) + "")
                    Sb.AppendLine("</span><br/>")
                    Sb.AppendLine(" <span class='MsgBy'>")
                    Sb.AppendLine("" + HttpUtility.HtmlEncode(row("USC_NAME").ToString) + "")
                    Sb.AppendLine("</span>")
                    Sb.AppendLine("</div></div>")
                Next
            Else
                ' When the query returns no rows, the fragment holds only a "No Messages Found !"
                ' notice.
                Sb.AppendLine("<div style='margin-left: 44%;margin-top: 6%;color: rgb(28, 144, 148);'>No Messages Found !</div>")
            End If
            Dim dctAsndReqData As New Dictionary(Of String, String)
            dctAsndReqData.Add("MainData", Sb.ToString)
            Return dctAsndReqData
        Catch ex As Exception
            objGen.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message +
                                       " Exception Path : " + HttpContext.Current.Request.RawUrl, ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Cancels a message by saving it with status "N" rather than removing it. It returns "S" on
    ''' success and "F" on a failed save or on any exception, such as a non-numeric Slno that makes
    ''' CInt throw.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DeleteMessage(ByVal Slno As String, ByVal PatientId As String) As String
        Try
            Dim objPatMsgBLL As New PatientMessageBLL
            Dim dto As New PatientMessageDto()
            Dim objGen As New GenFunction
            objGen.CheckSession()
            dto.PM_SLNO = CInt(Slno.Trim)
            dto.PMC_STATUS = "N"
            dto.PT_NO = PatientId
            ' Records the session user and hospital as the modifier, not values sent by the
            ' caller.
            dto.MODI_USERCODE = CStr(HttpContext.Current.Session("UserCode"))
            dto.MH_CODE = CStr(HttpContext.Current.Session("HoCode"))
            Dim result As Boolean = objPatMsgBLL.SaveEditMessage(dto)
            If result Then
                Return "S"
            Else
                Return "F"
            End If
        Catch ex As Exception
            Return "F"
        Finally
        End Try
    End Function
    Protected Sub btnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.ServerClick
        Dim objGen As New GenFunction
        Dim dto As New PatientMessageDto()
        Dim objPatMsgBLL As New PatientMessageBLL
        Try
            With dto
                ' Empty or whitespace-only text is not saved; the else branch shows a warning and
                ' refreshes instead.
                If (txtMsg.Value.Trim.Length > 0) Then
                    ' A serial number of 0 marks this as a new message.
                    .PM_SLNO = 0
                    .SUBJECT = txtMsg.Value.Trim
                    .PT_NO = Request("Pt_No").Trim
                    .MH_CODE = Session("HoCode").Trim
                    .PMC_PRIORITY = cmbPriority.SelectedValue
                    .PMC_STATUS = "Y"
                    .US_CODE = Session("UserCode")
                    ' Checks "remove block" before "remove alert", so if both boxes are ticked the
                    ' block removal wins. Either removal forces the alert and block flags to "N"
                    ' and records the old block text. Blocked-removed is set to "B" or "A"
                    ' accordingly.
                    If (chkRemove.Checked) Then
                        .alertreceived = "N"
                        .blockactivation = "N"
                        ' Get previous block message for Block History
                        .blockRemoval = True
                        .previousBlkMsg = hdnBlkMsg.Value
                        .blockRemoved = "B"
                    ElseIf (chkRmvAlert.Checked) Then
                        .alertreceived = "N"
                        .blockactivation = "N"
                        ' Get previous block message for Block History
                        .blockRemoval = True
                        .previousBlkMsg = hdnBlkMsg.Value
                        .blockRemoved = "A"
                    Else
                        ' Only when neither removal box is ticked do the alert and block
                        ' checkboxes set their flags, and blocked-removed is set to "N".
                        If (chkalert.Checked) Then
                            .alertreceived = "Y"
                        Else
                            .alertreceived = "N"
                        End If
                        If (chkblock.Checked) Then
                            .blockactivation = "Y"
                        Else
                            .blockactivation = "N"
                        End If
                        .blockRemoved = "N"
                    End If
                    If objPatMsgBLL.SaveEditMessage(dto) Then
                        ' Reloads the block hidden fields before triggering the client refresh, so
                        ' the next save sees the updated block text. It then clears the form and
                        ' resets the count to 20.
                        GetPatientBlockData()
                        objGen.RunScript(Me, "$('#btnRefresh').click();", False)
                        txtMsg.Value = ""
                        chkalert.Checked = False
                        chkblock.Checked = False
                        chkRemove.Checked = False
                        chkRmvAlert.Checked = False
                        hidMsgCount.Value = 20
                    Else
                        ' A false result from the save is turned into an exception, so it is
                        ' logged and reported through the same catch as other errors.
                        Throw New Exception("Error on save")
                    End If
                Else
                    objGen.RunScript(Me, "ShowError('Warning','Please enter any text')", False)
                    GetPatientBlockData()
                    objGen.RunScript(Me, "$('#btnRefresh').click();", False)
                End If
            End With
        Catch ex As Exception
            objGen.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message +
                                       " Exception Path : " + HttpContext.Current.Request.RawUrl, ex)
            objGen.RunScript(Me, "ShowError('Error','Something wrong happened');", True)
        Finally
            ' Returns focus to the message box whether the save succeeded, failed or was rejected.
            txtMsg.Focus()
        End Try
    End Sub
End Class
