Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Refund requests (REFUNDREQMAST) with their patient and requesting user; conditions come from the pages as SQL.</summary>
    Public Class RefundRequestBLL

        Private Const RefundQuery As String = "SELECT REFUNDREQMAST.*, PATIENT.PTC_PTNAME, USERMAST.USC_NAME FROM REFUNDREQMAST" &
            " JOIN PATIENT ON PATIENT.PT_NO = REFUNDREQMAST.PT_NO LEFT JOIN USERMAST ON USERMAST.US_CODE = REFUNDREQMAST.US_CODE WHERE "

        ''' <summary>The refund requests that are not cancelled, approved or not, that meet the condition.</summary>
        Public Function GetPendingAdvanceRefund(ByVal condition As String) As DataTable
            Return GetDataTable(RefundQuery & "REFUNDREQMAST.RFC_CANCEL = 'N'" & AndCondition(condition) & " ORDER BY RFD_DATE")
        End Function

        ''' <summary>The hospital's refund requests that meet the condition, of the bill type when one is given,
        ''' cancelled ones too when withCancelled is "Y", and of the approval state ("Y", "N" or "ALL").</summary>
        Public Function GetProcedureForRefundRequestApproval(ByVal condition As String, ByVal hoCode As String, ByVal billType As String, ByVal withCancelled As String, ByVal approval As String) As DataTable
            Return GetDataTable(RefundQuery & "REFUNDREQMAST.MH_CODE = @HoCode AND (@BillType = '' OR REFUNDREQMAST.RFC_BILLTYPE = @BillType)" &
                                " AND (@WithCancelled = 'Y' OR REFUNDREQMAST.RFC_CANCEL = 'N') AND (@Approval = 'ALL' OR REFUNDREQMAST.RFC_APPROVED = @Approval)" &
                                AndCondition(condition) & " ORDER BY RFD_DATE",
                                "@HoCode", hoCode, "@BillType", billType, "@WithCancelled", withCancelled, "@Approval", approval)
        End Function

        Private Shared Function AndCondition(ByVal condition As String) As String
            If condition = "" Then Return ""
            Return " AND (" & condition & ")"
        End Function

    End Class

End Namespace
