''' <summary>
''' The test runner. Started by Ambiente.Roda as a child process whose working folder is the drive
''' stand-in, its Sub Main creates the program's form as the program does (taking the lock), and for
''' a job behind the licence sets Licenca_DiretorioSite and reads the settings as LoadFRM does,
''' then calls the form's own handler (Frm_Envia_Caixas_Load, Timer1_Tick, Button1_Click, ...).
''' Each message box is answered with OK and its caption and text are printed on standard output.
''' "(retornou)" is printed when the handler returned without ending the process. With "Hold" it only takes the lock and waits for a line on standard input.
''' </summary>
Public Module Runner
    <STAThread>
    Public Sub Main(ByVal args As String())
        Dim respostas As New Timer With {.Interval = 100}
        AddHandler respostas.Tick, AddressOf RespondeMensagens
        respostas.Start()
        Dim formulario As New Frm_Envia_Caixas
        If args(0) = "Hold" Then
            Console.WriteLine("pronto")
            Console.ReadLine()
            Return
        End If
        If args.Length > 1 Then
            Licenca_DiretorioSite = args(1)
            If Not OpenFuncao.ConfiguracaoMrCHEF(False) Then End
        End If
        formulario.GetType().GetMethod(args(0), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(formulario, New Object() {formulario, EventArgs.Empty})
        Console.WriteLine("(retornou)")
    End Sub

    Private Sub RespondeMensagens(ByVal sender As Object, ByVal e As EventArgs)
        For Each caixa As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Console.WriteLine("[" & caixa.Text & "] " & caixa.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(caixa))
            caixa.DialogResult = DialogResult.OK
        Next
    End Sub
End Module
