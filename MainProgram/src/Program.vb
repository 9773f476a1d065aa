''' <summary>
''' The program's start: opens the main window.
''' </summary>
Module Program

    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        AddHandler Application.ThreadException, AddressOf OnThreadException
        Application.Run(New MainForm())
    End Sub

    ''' <summary>
    ''' A bound text box holding a half-typed or empty number throws on Mono from the binding, where
    ''' the Framework's binding keeps the old value; that one is passed over. Anything else is shown
    ''' and the program goes on.
    ''' </summary>
    Private Sub OnThreadException(sender As Object, e As Threading.ThreadExceptionEventArgs)
        If TypeOf e.Exception Is ArgumentException AndAlso e.Exception.TargetSite?.DeclaringType Is GetType(Binding) Then Return
        MessageBox.Show(e.Exception.Message, "Section Designer", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Module
