Imports System
Imports System.Windows
''' <summary>
''' One delivery-slip item line. SaveData_ROLL_SlipEntry makes one but fills the item rows
''' straight from the grid, so it has no fields yet.
''' </summary>
Public Class Obj_I_Sl_Ch_It
End Class
