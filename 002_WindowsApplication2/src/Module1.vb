' Rewrites a default-code-page text file as UTF-8 line by line, then shows a message.
Option Strict On

Imports System.IO
Imports System.Text


Module Module1
    Sub main(ByVal CmdArgs() As String)
        ' Needs two arguments, input path then output path; fewer throws IndexOutOfRangeException.
        Dim inPath As String = CmdArgs(0)
        Dim outPath As String = CmdArgs(1)
        Dim SR As New StreamReader(inPath, Encoding.Default)
        Dim SW As New StreamWriter(outPath, False, Encoding.UTF8)

        Do
            Dim line As String = SR.ReadLine()
            If line Is Nothing Then
                Exit Do
            End If
            ' Each line, the last included, ends with Environment.NewLine, whatever ending it had.
            SW.WriteLine(line)

        Loop

        SR.Close()
        SW.Close()
        MsgBox("Finish convert")

    End Sub

End Module
