' Copies a text file line by line from the default code page into a UTF-8 file, after checking the
' arguments and whether the files exist through message boxes.
Imports System.Text


Module Module1
Sub main(ByVal CmdArgs() As String)
' UBound is 1 only for exactly two arguments; none gives -1.
If UBound(CmdArgs) <> 1 Then
    MsgBox("Require two arguments in command line" & vbCrLf & _
        "ConvertDefaultCP2UTF8.exe FileFrom FileTo")
    Exit Sub
End If
Dim sIn As String
Dim sOut As String
If Dir(CmdArgs(0)) = "" Then MsgBox("Input File " & CmdArgs(0) & " does not exist!"): Exit Sub
If Dir(CmdArgs(1)) <> "" Then If MsgBox("Output File " & CmdArgs(1) & " exists! Overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
sIn = CmdArgs(0)
sOut = CmdArgs(1)
Dim inStream As New System.IO.StreamReader(sIn, System.Text.Encoding.Default)
Dim outStream As New System.IO.StreamWriter(sOut, False, System.Text.Encoding.UTF8)
Do
    ' ReadLine returns Nothing at end of file; each original line break is rewritten as the
    ' writer's newline.
    Dim sLine As String = inStream.ReadLine
    If sLine Is Nothing Then Exit Do
    outStream.WriteLine(sLine)
Loop
inStream.Close()
outStream.Close()
MsgBox("Finish convert")
End Sub
End Module
