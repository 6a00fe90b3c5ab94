' Stand-in for Windows' WScript.Shell COM object, which Mono does not have. AppAssist.exe makes it with
' CreateObject("WScript.Shell"), found by its ProgId in this dll beside the exe. It holds only the
' members FrmAssist.CreateShortcutInStartUp calls; Save writes the shortcut as plain text lines.
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell"), ComVisible(True)>
Public Class Shell
    ''' <summary>The folder of a special name such as "Desktop".</summary>
    Public ReadOnly Property SpecialFolders(name As String) As String
        Get
            Return Environment.GetFolderPath(CType([Enum].Parse(GetType(Environment.SpecialFolder), name), Environment.SpecialFolder))
        End Get
    End Property

    Public Function CreateShortcut(pathName As String) As Shortcut
        Return New Shortcut With {.FullName = pathName}
    End Function
End Class

Public Class Shortcut
    Public Property FullName As String
    Public Property TargetPath As String
    Public Property WorkingDirectory As String
    Public Property WindowStyle As Integer
    Public Property Description As String

    Public Sub Save()
        File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "WorkingDirectory=" & WorkingDirectory,
                                      "WindowStyle=" & WindowStyle, "Description=" & Description})
    End Sub
End Class
