''' <summary>The start, through the form's own constructor and Load.</summary>
Public Class InicioTests
    <Fact>
    Public Sub LicencaRecusadaEncerraAntesDeQualquerEtapa()
        Prepara()
        ' Without a second argument, the runner skips the settings check. The licence message is
        ' the only output and no "(retornou)" follows it, so the process ended.
        Assert.Equal("[Licenca] Arquivo de Licença nao encontrado !" & vbLf, Roda("Frm_Envia_Caixas_Load"))
    End Sub

    <Fact>
    Public Sub SegundaCopiaEncerraComAviso()
        Prepara()
        Using primeira = Inicia("Hold")
            ' Waiting for "pronto" makes sure the first process holds the lock before the second
            ' starts. Writing a line afterwards releases the first process.
            Assert.Equal("pronto", primeira.StandardOutput.ReadLine())
            Assert.Equal("[EnviaCaixasNet] Outra instância do aplicativo [EnviaCaixasNet] está em execução !" & vbLf, Roda("Frm_Envia_Caixas_Load"))
            primeira.StandardInput.WriteLine()
            primeira.WaitForExit()
        End Using
    End Sub
End Class
