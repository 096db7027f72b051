Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Messages about a patient, and the patient's block or alert per hospital that a message sets or
    ''' lifts.
    ''' </summary>
    Public Class PatientMessageBLL
        ''' <summary>The patient's block or alert row that also meets filter, SQL on patient_blocks.</summary>
        Public Function GetPatientBlockData(ByVal ptNo As String, ByVal filter As String) As DataTable
            Return Fill("SELECT PTC_STOP, PTC_DESC, PTC_PTMERGE FROM patient_blocks WHERE PTC_PTNO = @ptno AND " & filter,
                        "ptno", ptNo)
        End Function

        ''' <summary>
        ''' The patient's newest active messages, at most count, that meet filter, SQL appended to the
        ''' condition; with the writer's name and the date and time written as text.
        ''' </summary>
        Public Function GetPtMessageDT(ByVal ptNo As String, ByVal count As Integer, ByVal filter As String) As DataTable
            Return Fill("SELECT m.PMN_SLNO, m.PMC_SUBJECT, m.US_CODE, u.USC_NAME, m.PMC_PRIORITY, m.PMC_SHOWALERT," &
                        " m.PMC_BLOCKACTIVITY, m.PMC_BLOCKREMOVED, to_char(m.PMD_DATE, 'DD/MM/YYYY') AS MsgDate," &
                        " to_char(m.PMD_DATE, 'HH24:MI') AS MsgTime" &
                        " FROM patient_messages m LEFT JOIN users u ON u.US_CODE = m.US_CODE" &
                        " WHERE m.PT_NO = @ptno AND m.PMC_STATUS = 'Y' " & filter &
                        " ORDER BY m.PMN_SLNO DESC LIMIT @count", "ptno", ptNo, "count", count)
        End Function

        ''' <summary>
        ''' Writes a new message (PM_SLNO 0) with the block or alert it sets or lifts, or the status of
        ''' message PM_SLNO, in one transaction. True when the message row was written.
        ''' </summary>
        Public Function SaveEditMessage(ByVal dto As PatientMessageDto) As Boolean
            Dim written As Integer
            Using conn = Connect(), tran = conn.BeginTransaction()
                If dto.PM_SLNO = 0 Then
                    written = Execute(conn, "INSERT INTO patient_messages (PT_NO, MH_CODE, PMC_SUBJECT, PMC_PRIORITY, PMC_STATUS," &
                                      " PMC_SHOWALERT, PMC_BLOCKACTIVITY, PMC_BLOCKREMOVED, US_CODE)" &
                                      " VALUES (@ptno, @mh, @subject, @priority, @status, @alert, @block, @removed, @user)",
                                      "ptno", dto.PT_NO, "mh", dto.MH_CODE, "subject", dto.SUBJECT, "priority", dto.PMC_PRIORITY,
                                      "status", dto.PMC_STATUS, "alert", dto.alertreceived, "block", dto.blockactivation,
                                      "removed", dto.blockRemoved, "user", dto.US_CODE)
                    If dto.blockRemoval Then
                        Execute(conn, "DELETE FROM patient_blocks WHERE PTC_PTNO = @ptno AND PTC_MHCODE = @mh",
                                "ptno", dto.PT_NO, "mh", dto.MH_CODE)
                        Execute(conn, "INSERT INTO patient_block_history (PBH_PTNO, PBH_MHCODE, PBH_DESC, PBH_REMOVED, US_CODE)" &
                                " VALUES (@ptno, @mh, @desc, @removed, @user)", "ptno", dto.PT_NO, "mh", dto.MH_CODE,
                                "desc", dto.previousBlkMsg, "removed", dto.blockRemoved, "user", dto.US_CODE)
                    ElseIf dto.alertreceived = "Y" OrElse dto.blockactivation = "Y" Then
                        Execute(conn, "INSERT INTO patient_blocks (PTC_PTNO, PTC_MHCODE, PTC_STOP, PTC_DESC, PTC_PTMERGE)" &
                                " VALUES (@ptno, @mh, @stop, @desc, 'N') ON CONFLICT (PTC_PTNO, PTC_MHCODE) DO UPDATE" &
                                " SET PTC_STOP = EXCLUDED.PTC_STOP, PTC_DESC = EXCLUDED.PTC_DESC, PTC_PTMERGE = 'N'",
                                "ptno", dto.PT_NO, "mh", dto.MH_CODE, "stop", dto.blockactivation,
                                "desc", dto.SUBJECT)
                    End If
                Else
                    written = Execute(conn, "UPDATE patient_messages SET PMC_STATUS = @status, MODI_USERCODE = @user," &
                                      " PMD_MODIDATE = now() WHERE PMN_SLNO = @slno AND PT_NO = @ptno AND MH_CODE = @mh",
                                      "status", dto.PMC_STATUS, "user", dto.MODI_USERCODE, "slno", dto.PM_SLNO,
                                      "ptno", dto.PT_NO, "mh", dto.MH_CODE)
                End If
                tran.Commit()
            End Using
            Return written > 0
        End Function
    End Class
End Namespace
