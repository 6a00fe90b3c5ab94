' Holds one record's values as public, mutable fields, with no methods, constructor logic or
' validation, so callers read and write the members directly. Every String field starts as
' String.Empty and every numeric field as zero, so no field of a new instance holds Nothing. No
' field is derived from another: each holds only what was last assigned.
Imports System
Imports System.Windows
Public Class Obj_T_Sales
    Public T_CO_PATH As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_TR_CODE As Int32 = 0
    Public T_SRAL_NO As Int32 = 0
    Public T_BILL_NO As Int32 = 0
    Public T_CBILL_NO As String = String.Empty
    Public T_NCBILL_NO As String = String.Empty
    ''' <summary>
    ''' Date-like values are Strings rather than Date, so nothing parses or checks them on
    ''' assignment, and comparing two of them compares text, not calendar order.
    ''' </summary>
    Public T_BILL_DATE As String = String.Empty
    Public T_CHLN_NO As Int32 = 0
    Public T_CCHLN_NO As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    Public T_ORD_NO As String = String.Empty
    Public T_ORD_DATE As String = String.Empty
    Public T_LOT_NO As String = String.Empty
    Public T_DL_CODE As Int32 = 0
    Public T_AC_CODE As Int32 = 0
    Public T_BR_CODE As Int32 = 0
    Public T_TRNS_CODE As Int32 = 0
    Public T_ST_CODE As Int32 = 0
    Public T_TY_CODE As Int32 = 0
    Public T_HASTE As String = String.Empty
    Public T_TO_PCS As Int32 = 0
    Public T_TO_QTY As Decimal = 0.0
    Public T_TO_QTY1 As Decimal = 0.0
    Public T_TO_KGS As Decimal = 0.0
    ''' <summary>
    ''' T_SUB_TOT, T_NET_TOT and T_ROUND_OFF are independent stored values; changing one leaves the
    ''' others as they were, so code that alters amounts has to set each total itself.
    ''' </summary>
    Public T_SUB_TOT As Decimal = 0.0
    Public T_NET_TOT As Decimal = 0.0
    Public T_ROUND_OFF As Decimal = 0.0
    Public T_LR_NO As String = String.Empty
    Public T_LR_DATE As String = String.Empty
    Public T_WEIGHT As Decimal = 0.0
    Public T_FREIGHT As Decimal = 0.0
    Public T_DUE_DAYS As Int32 = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_STATUS As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    Public T_REMARK_3 As String = String.Empty
    ''' <summary>
    ''' The numbered T_PER, T_AMT and T_PM fields are separate members, not arrays, so they cannot
    ''' be indexed in a loop; the seventh of each is declared further down, after T_BOOK_NO.
    ''' </summary>
    Public T_PER_1 As Decimal = 0.0
    Public T_AMT_1 As Decimal = 0.0
    Public T_PER_2 As Decimal = 0.0
    Public T_AMT_2 As Decimal = 0.0
    Public T_PER_3 As Decimal = 0.0
    Public T_AMT_3 As Decimal = 0.0
    Public T_PER_4 As Decimal = 0.0
    Public T_AMT_4 As Decimal = 0.0
    Public T_PER_5 As Decimal = 0.0
    Public T_AMT_5 As Decimal = 0.0
    Public T_PER_6 As Decimal = 0.0
    Public T_AMT_6 As Decimal = 0.0
    Public T_AL_HEAD1 As String = String.Empty
    Public T_AL_HEAD2 As String = String.Empty
    Public T_AL_HEAD3_RD As String = String.Empty
    Public T_SGC As String = String.Empty
    Public T_SEND_ENTNO As Int32 = 0
    Public T_T_ADD As Decimal = 0.0
    Public T_T_LESS As Decimal = 0.0
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty
    Public T_BOOK_NO As Int32 = 0
    Public T_PM_7 As String = String.Empty
    Public T_PER_7 As Decimal = 0.0
    Public T_AMT_7 As Decimal = 0.0
    Public T_PRINT_COPY As Int32 = 0
    Public T_OPEN_CLOSE As String = String.Empty
    Public T_DOLLAR_RATE As Decimal = 0.0
    Public T_CREATED_BY As String = String.Empty
    Public T_CREATED_TIME As String = String.Empty
    Public T_MODIFY_BY As String = String.Empty
    Public T_MODIFY_TIME As String = String.Empty
    Public T_EWAY_NO As String = String.Empty
    Public T_EWAY_DATE As String = String.Empty
    Public T_EWAY_DATE_UPTO As String = String.Empty
    Public T_BALE_NO_INT As Int32 = 0
    Public T_SL_STATE_CODE As Int32 = 0
    Public T_BOOK_NAME As String = String.Empty
    ''' <summary>
    ''' Each name field sits apart from its code field, so assigning a new code leaves the old name
    ''' in place.
    ''' </summary>
    Public T_AC_NAME As String = String.Empty
    Public T_DL_NAME As String = String.Empty
    Public T_BR_NAME As String = String.Empty
    Public T_ST_NAME As String = String.Empty
    Public T_TRNS_NAME As String = String.Empty
    Public T_TYPE_NAME As String = String.Empty
    ''' <summary>
    ''' Amounts are not computed from percentages: with T_SGST_PER at 9 and T_TAXABLE_AMT at 1000,
    ''' T_SGST_AMT stays 0 until it is assigned.
    ''' </summary>
    Public T_SGST_AMT As Decimal = 0.0
    Public T_CGST_AMT As Decimal = 0.0
    Public T_IGST_AMT As Decimal = 0.0
    Public T_CESS_AMT As Decimal = 0.0
    Public T_SGST_PER As Decimal = 0.0
    Public T_CGST_PER As Decimal = 0.0
    Public T_IGST_PER As Decimal = 0.0
    Public T_CESS_PER As Decimal = 0.0
    Public T_TXA_GST_AMT As Decimal = 0.0
    Public DIS_PER1 As Decimal = 0.0
    Public DIS_AMT1 As Decimal = 0.0
    Public DIS_PER2 As Decimal = 0.0
    Public DIS_AMT2 As Decimal = 0.0
    Public T_RD_AMT1 As Decimal = 0.0
    Public T_ADD_AMT1 As Decimal = 0.0
    Public T_ADD_AMT1_HEAD As String = String.Empty
    Public T_ADD_AMT3_HEAD As String = String.Empty
    Public T_TDS_PER As Decimal = 0.0
    Public T_TDS_AMT As Decimal = 0.0
    Public T_ON_TDS_AMT As Decimal = 0.0
    Public T_SLAB_CODE As Decimal = 0.0
    Public T_TOT_GST_PER As Decimal = 0.0
    Public T_TOT_GST_AMT As Decimal = 0.0
    Public T_TAXABLE_AMT As Decimal = 0.0
    Public T_HSN_CODE As String = String.Empty
    Public T_TCS_PER As Decimal = 0.0
    Public T_TCS_AMT As Decimal = 0.0
    Public T_BRKCOMMI_PER As Decimal = 0.0
    Public T_BRK_NCBILL_NO As String = String.Empty
    ''' <summary>
    ''' An empty T_IRN, T_ACK_NO or T_ACK_DATE equals the starting value, so the object cannot tell
    ''' an unset field from one set to empty.
    ''' </summary>
    Public T_IRN As String = String.Empty
    Public T_ACK_NO As String = String.Empty
    Public T_ACK_DATE As String = String.Empty
End Class
