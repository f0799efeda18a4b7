''' <summary>
''' Turns on visual styles, then runs Form1 as the main window until it closes.
''' </summary>
Module Program
    <STAThread()>
    Friend Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1())
    End Sub
End Module
