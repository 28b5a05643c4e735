' Runs each program's Module1.main; a timer answers the message boxes and keeps their texts.
Module Tests
    ''' <summary>
    ''' Texts of the message boxes seen during the current Run, in the order the timer found them;
    ''' Check compares them in order and count.
    ''' </summary>
    Private Boxes As New List(Of String)
    Private Failed As Integer
    Private ReadOnly InFile As String = Path.GetTempFileName()
    Private ReadOnly OutFile As String = InFile & ".out"

    ''' <summary>
    ''' A non-Nothing outText pre-creates the output file so the program meets its overwrite prompt.
    ''' The timer starts before main because main blocks inside modal boxes, whose message loop
    ''' still delivers Tick.
    ''' </summary>
    Private Sub Run(main As Action(Of String()), answer As DialogResult, outText As String, ParamArray args As String())
        File.WriteAllText(InFile, "é" & vbCrLf & "b")
        File.Delete(OutFile)
        If outText IsNot Nothing Then File.WriteAllText(OutFile, outText)
        Boxes.Clear()
        Dim timer As New Timer
        AddHandler timer.Tick, Sub() AnswerBoxes(answer)
        timer.Start()
        main(args)
        timer.Stop()
    End Sub

    Private Sub AnswerBoxes(answer As DialogResult)
        ' ToList takes a snapshot, since setting DialogResult closes a modal form and changes
        ' OpenForms.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Each open form is expected to carry a private instance field msgbox_text holding the
            ' shown text.
            Boxes.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
            box.DialogResult = answer
        Next
    End Sub

    Private Sub Check(name As String, ok As Boolean, ParamArray expectedBoxes As String())
        If Not ok OrElse Not Boxes.SequenceEqual(expectedBoxes) Then Failed += 1 : Console.WriteLine("FAIL " & name)
    End Sub

    Private Function Converts() As Boolean
        ' Expected output is the UTF-8 preamble, then "é", newline, "b" and a trailing newline.
        Return File.ReadAllBytes(OutFile).SequenceEqual(System.Text.Encoding.UTF8.GetPreamble().Concat(System.Text.Encoding.UTF8.GetBytes("é" & Environment.NewLine & "b" & Environment.NewLine)))
    End Function

    Function Main() As Integer
        Dim convert As Action(Of String()) = AddressOf ConvertDefaultCP2UTF8.Module1.main
        Run(convert, DialogResult.OK, Nothing, InFile, OutFile)
        Check("job 1 converts", Converts(), "Finish convert")
        Run(AddressOf WindowsApplication2.Module1.main, DialogResult.OK, Nothing, InFile, OutFile)
        Check("job 2 converts", Converts(), "Finish convert")
        Run(convert, DialogResult.OK, Nothing, InFile)
        Check("one argument", Not File.Exists(OutFile), "Require two arguments in command line" & vbCrLf & "ConvertDefaultCP2UTF8.exe FileFrom FileTo")
        Run(convert, DialogResult.OK, Nothing, InFile & "x", OutFile)
        Check("missing input", Not File.Exists(OutFile), "Input File " & InFile & "x does not exist!")
        Dim ask As String = "Output File " & OutFile & " exists! Overwrite?"
        ' Answering No must leave the pre-written "keep" untouched.
        Run(convert, DialogResult.No, "keep", InFile, OutFile)
        Check("overwrite No", File.ReadAllText(OutFile) = "keep", ask)
        Run(convert, DialogResult.Yes, "old", InFile, OutFile)
        Check("overwrite Yes", Converts(), ask, "Finish convert")
        ' 6 is the number of Check calls above.
        Console.WriteLine((6 - Failed) & " passed, " & Failed & " failed")
        ' The exit code is 1 if any check failed.
        Return If(Failed = 0, 0, 1)
    End Function
End Module
