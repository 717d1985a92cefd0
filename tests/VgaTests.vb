''' <summary>
''' Deletes vga.ini beside vga's assembly, runs its Main, and checks that the file's first line is
''' the primary screen's working-area height.
''' </summary>
Public Class VgaTests
    <Fact>
    Public Sub WritesWorkingAreaHeightBesideItself()
        Dim exe = GetType(vga.Module1).Assembly.Location
        Dim ini = Path.Combine(Path.GetDirectoryName(exe), "vga.ini")
        File.Delete(ini)
        vga.Module1.Main()
        Dim height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
        Assert.Equal(height.ToString(), File.ReadAllLines(ini)(0))
    End Sub
End Class
