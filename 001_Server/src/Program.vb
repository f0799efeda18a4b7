Module Program
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment here.
    ''' </summary>
    <STAThread()>
    Friend Sub Main(args As String())
        ' To customize application configuration such as set high DPI settings or default font,
        ' see https://aka.ms/applicationconfiguration.
        Application.EnableVisualStyles()
        ' Must run before any control is created.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form1)
    End Sub

End Module
