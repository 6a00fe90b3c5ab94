Imports System
Imports System.Windows
''' <summary>
''' Holds one delivery-slip (challan) header as public fields with no checks, read by
''' SaveData_ROLL_SlipEntry.
''' </summary>
Public Class Obj_I_Sl_Challan
    ''' <summary>
    ''' Every field is public with a zero or empty default, so any field the export leaves unset
    ''' reaches SaveData_ROLL_SlipEntry as 0 or an empty string. T_AC_CODE gets the party's account
    ''' code, or 0 when the party name is not found.
    ''' </summary>
    Public T_AC_CODE As Int32 = 0
    Public T_AL_HEAD1 As String = String.Empty
    Public T_AL_HEAD2 As String = String.Empty
    Public T_AMT_1 As Decimal = 0.0
    Public T_AMT_2 As Decimal = 0.0
    Public T_AMT_3 As Decimal = 0.0
    Public T_AMT_4 As Decimal = 0.0
    Public T_AMT_5 As Decimal = 0.0
    Public T_AMT_6 As Decimal = 0.0
    ''' <summary>
    ''' The date fields are plain strings. The export fills each of them with the first ten
    ''' characters of the online Bill Date.
    ''' </summary>
    Public T_BILL_DATE As String = String.Empty
    Public T_BR_CODE As Int32 = 0
    Public T_CCHLN_NO As String = String.Empty
    Public T_CHLN_DATE As String = String.Empty
    ''' <summary>
    ''' T_CHLN_NO holds the numeric form of the slip number, while T_NCCHLN_NO keeps the same number
    ''' as the original text.
    ''' </summary>
    Public T_CHLN_NO As Int32 = 0
    Public T_DL_CODE As Int32 = 0
    Public T_DUE_DATE As String = String.Empty
    Public T_DUE_DAYS As Int32 = 0
    Public T_ENT_NO As Int32 = 0
    Public T_FREIGHT As Decimal = 0.0
    Public T_HASTE As String = String.Empty
    Public T_LOT_NO As String = String.Empty
    Public T_LR_DATE As String = String.Empty
    Public T_LR_NO As String = String.Empty
    Public T_NCBILL_NO As String = String.Empty
    Public T_NCCHLN_NO As String = String.Empty
    Public T_NET_TOT As Decimal = 0.0
    Public T_ORD_DATE As String = String.Empty
    Public T_ORD_NO As String = String.Empty
    Public T_PER_1 As Decimal = 0.0
    Public T_PER_2 As Decimal = 0.0
    Public T_PER_3 As Decimal = 0.0
    Public T_PER_4 As Decimal = 0.0
    Public T_PER_5 As Decimal = 0.0
    Public T_PER_6 As Decimal = 0.0
    ''' <summary>
    ''' T_PM_1 to T_PM_6 hold sign characters paired with T_PER_n and T_AMT_n. The export sets the
    ''' first two to "-" and the rest to "+", and leaves every percentage and amount at 0.
    ''' </summary>
    Public T_PM_1 As String = String.Empty
    Public T_PM_2 As String = String.Empty
    Public T_PM_3 As String = String.Empty
    Public T_PM_4 As String = String.Empty
    Public T_PM_5 As String = String.Empty
    Public T_PM_6 As String = String.Empty
    Public T_REMARK_1 As String = String.Empty
    Public T_REMARK_2 As String = String.Empty
    Public T_ROUND_OFF As Decimal = 0.0
    Public T_SEND_ENTNO As Int32 = 0
    Public T_SGC As String = String.Empty
    Public T_SRAL_NO As Int32 = 0
    Public T_STATUS As String = String.Empty
    Public T_ST_CODE As Int32 = 0
    Public T_SUB_TOT As Decimal = 0.0
    Public T_TO_KGS As Decimal = 0.0
    Public T_TO_PCS As Int32 = 0
    Public T_TO_QTY As Decimal = 0.0
    Public T_TO_QTY1 As Decimal = 0.0
    Public T_TRNS_CODE As Int32 = 0
    ''' <summary>
    ''' The export sets T_TR_CODE to the fixed value 101 for every slip, while T_TRNS_CODE above
    ''' receives the transport code looked up by name.
    ''' </summary>
    Public T_TR_CODE As Int32 = 0
    Public T_TY_CODE As Int32 = 0
    Public T_T_ADD As Decimal = 0.0
    Public T_T_LESS As Decimal = 0.0
    Public T_WEIGHT As Decimal = 0.0
End Class
