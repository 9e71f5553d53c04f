' Stand-in for the Windows Script Host (IWshRuntimeLibrary / "WScript.Shell"), which cannot be had
' off Windows. Only the members the programs call: CreateShortcut and the shortcut's properties.
' Save writes a plain text file at the shortcut's path naming its target, arguments and folder.
' Each program compiles this file in, as it would embed the interop types.
Imports System.Runtime.InteropServices

Namespace Global.IWshRuntimeLibrary

<ProgId("WScript.Shell")>
Public Class WshShell
    Public Function CreateShortcut(ByVal PathLink As String) As Object
        Return New WshShortcut(PathLink)
    End Function
End Class

Public Class WshShortcut
    Public ReadOnly FullName As String
    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Description As String = ""
    Public Property IconLocation As String = ""
    Public Property WindowStyle As Integer = 1

    Public Sub New(ByVal pPath As String)
        FullName = pPath
    End Sub

    Public Sub Save()
        IO.File.WriteAllLines(FullName, {"[Shortcut]", "TargetPath=" & TargetPath, "Arguments=" & Arguments,
            "WorkingDirectory=" & WorkingDirectory, "Description=" & Description,
            "IconLocation=" & IconLocation, "WindowStyle=" & WindowStyle})
    End Sub
End Class
End Namespace
