''' <summary>
''' Writes the primary screen's working-area height as text to vga.ini beside the running assembly,
''' with apath supplying that folder ending in a backslash.
''' </summary>
Module Module1

    Sub Main()
        ' Any failure skips to the next line, so a failed write ends silently.
        On Error Resume Next
        Dim s, dir
        Dim out As System.IO.StreamWriter
        Dim fname
        Dim w As Int32 = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        s = w.ToString
        dir = apath()
        fname = dir & "vga.ini"
        out = System.IO.File.CreateText(fname)
        out.WriteLine(s)
        out.Flush()
        out.Close()

    End Sub

    Function apath()
        Dim s, es
        s = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

        ' Mid with Len(s) reads the last character, so a backslash is added only when it is
        ' missing.
        If Mid(s, Len(s)) = "\" Then
            es = s
        Else
            es = s & "\"
        End If

        apath = es
    End Function
End Module
