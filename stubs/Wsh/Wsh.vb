' Stands in for the Windows Script Host object model (IWshRuntimeLibrary, wshom.ocx) that TorbenorCK uses to put
' shortcuts on the desktop. Windows shell links can't be made here, so Save writes the shortcut's values as a plain
' INI-like text file at the shortcut's path (e.g. Desktop\楽送評価版.lnk) in place of a binary .lnk.
Namespace IWshRuntimeLibrary

    Public Class WshShell
        Public Function CreateShortcut(ByVal PathLink As String) As Object
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    Public Class IWshShortcut
        Private ReadOnly FullName As String
        Public TargetPath As String
        Public Arguments As String
        Public WorkingDirectory As String
        Public IconLocation As String
        Public WindowStyle As Integer
        Public Description As String

        Friend Sub New(ByVal PathLink As String)
            FullName = PathLink
        End Sub

        Public Sub Save()
            System.IO.File.WriteAllLines(FullName, {"[Shortcut]", "TargetPath=" & TargetPath, "Arguments=" & Arguments,
                "WorkingDirectory=" & WorkingDirectory, "IconLocation=" & IconLocation,
                "WindowStyle=" & WindowStyle, "Description=" & Description})
        End Sub
    End Class

End Namespace
