' Holds one row's values as public fields with no behaviour, repeating several Obj_T_Sales names
' (T_CO_PATH, T_ENT_NO, T_TR_CODE, T_NCCHLN_NO, T_BILL_DATE) with the same types; neither class
' links a row to a record, so those values agree only when callers copy them.
Imports System
Imports System.Windows
Public Class Obj_T_Sl_Item
    Public T_CO_PATH As String = String.Empty
    Public T_TR_TYPE As String = String.Empty
    Public T_ENT_NO As Int32 = 0
    Public T_SR_NO As Int32 = 0
    Public T_TR_CODE As Int32 = 0
    Public T_NCCHLN_NO As String = String.Empty
    Public T_BILL_DATE As String = String.Empty
    Public T_ITEM_CODE As Int32 = 0
    Public T_IT_DISC1 As String = String.Empty
    Public T_IT_DISC2 As String = String.Empty
    Public T_IT_DISC3 As String = String.Empty
    Public T_IT_DISC4 As String = String.Empty
    Public T_IT_DISC5 As String = String.Empty
    Public T_IT_FLD As Int32 = 0
    Public T_IT_CUT As Decimal = 0.0
    Public T_IT_PCS As Int32 = 0
    Public T_IT_QTY As Decimal = 0.0
    Public T_IT_QTY1 As Decimal = 0.0
    Public T_IT_KGS As Decimal = 0.0
    Public T_IT_RATE As Decimal = 0.0
    Public T_IT_MRP As Decimal = 0.0
    Public T_IT_AMOUNT As Decimal = 0.0
    Public T_CP As String = String.Empty
    Public T_SGS As String = String.Empty
    Public T_UNIT_CODE As Int32 = 0
    ''' <summary>
    ''' Each percent and amount pair is stored independently: setting T_DISC_PER1 to 5 leaves
    ''' T_DISC_AMT1 at 0.
    ''' </summary>
    Public T_DISC_PER1 As Decimal = 0.0
    Public T_DISC_AMT1 As Decimal = 0.0
    Public T_DISC_PER2 As Decimal = 0.0
    Public T_DISC_AMT2 As Decimal = 0.0
    Public T_DISC_PER3 As Decimal = 0.0
    Public T_DISC_AMT3 As Decimal = 0.0
    Public T_VAT_PER1 As Decimal = 0.0
    Public T_VAT_AMT1 As Decimal = 0.0
    Public T_IT_DISC6 As String = String.Empty
    Public T_VAT_PER2 As Decimal = 0.0
    Public T_VAT_AMT2 As Decimal = 0.0
    ''' <summary>
    ''' These two have no initializer, but an Int32 field defaults to 0, so they start like the
    ''' other integer fields.
    ''' </summary>
    Public T_XX_ENTNO As Int32
    Public T_XX_ENT_SRNO As Int32
    Public T_STOCK_CP As String = String.Empty
End Class
