' Stand-in for two members of Visual Basic's run-time library (Microsoft.VisualBasic.FileSystem),
' as frmMain.ConvertShell calls them. Mono's library writes a file opened in OpenMode.Output in UTF-8,
' where Windows writes the system code page (Encoding.Default), so the page came out in UTF-8 under a
' Shift_JIS meta. Here an Output file is opened in OpenMode.Binary, whose FilePut of a String writes
' Encoding.Default; all else is handed on to Microsoft.VisualBasic.
Module FileSystem

    Public Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode)
        If Mode = OpenMode.Output Then
            IO.File.Delete(FileName)
            Mode = OpenMode.Binary
        End If
        Microsoft.VisualBasic.FileOpen(FileNumber, FileName, Mode)
    End Sub

    Public Sub Print(ByVal FileNumber As Integer, ByVal Output As String)
        FilePut(FileNumber, Output)
    End Sub

End Module
