''' <summary>
''' Stand-in for Planimetrie2dxf.exe, the suite's program that turns a plan PDF into a drawing: it
''' only records the path it was started with, a line each, in Planimetrie2dxf.log in the temp folder.
''' </summary>
Module Planimetrie2dxf
    Sub Main()
        IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetTempPath(), "Planimetrie2dxf.log"), Command() & vbLf)
    End Sub
End Module
