''' <summary>The configuration check and the rules of OpenFuncao that the program rests on.</summary>
Public Class OpenFuncaoTests
    <Fact>
    Public Sub SemArquivoDeConfiguracaoOPassoPara()
        Prepara()
        ' The file is removed after Prepara wrote it. The runner's settings check then shows the
        ' box and ends the process, so no "(retornou)" is printed.
        IO.File.Delete(C(OpenFuncao.arqConfig))
        Assert.Equal("[EnviaCaixasNet] Arquivo de configuração C:\Ms\MisterChefNet\MisterChefNet.ini não encontrado !" & vbLf, Roda("Timer1_Tick", "lojas"))
    End Sub

    <Fact>
    Public Sub LeDadoArquivoIniDaOPadraoQuandoFaltaArquivoSecaoOuChave()
        Dim arquivo = IO.Path.GetTempFileName()
        IO.File.WriteAllText(arquivo, "[Geral]" & vbCrLf & "Endereco FTP = ftp.central" & vbCrLf & "[Envio XML]" & vbCrLf & "Weekly=2" & vbCrLf)
        ' Section and key are matched without regard to case, and spaces around "=" are ignored.
        Assert.Equal("ftp.central", LeDadoArquivoIni("geral", "endereco ftp", "x", arquivo))
        ' A key that exists only in another section still gives the default.
        Assert.Equal("x", LeDadoArquivoIni("Geral", "Weekly", "x", arquivo))
        Assert.Equal("x", LeDadoArquivoIni("Outra", "Endereco FTP", "x", arquivo))
        Assert.Equal("x", LeDadoArquivoIni("Geral", "Endereco FTP", "x", arquivo & ".falta"))
        IO.File.Delete(arquivo)
    End Sub

    <Fact>
    Public Sub NumerosEDatas()
        ' The number is padded with zeros on the left to the given width. A trailing CRLF is
        ' ignored, so "45" & vbCrLf gives "0045".
        Assert.Equal("0012", Formata_Numero_Fixo("12", 4, 0))
        Assert.Equal("0045", Formata_Numero_Fixo("45" & vbCrLf, 4, 0))
        ' Text that is not numeric, an empty string and DBNull all give 0 instead of an error.
        Assert.Equal(0.0, CDbl2("abc"))
        Assert.Equal(0.0, CDbl2(""))
        Assert.Equal(0.0, CDbl2(DBNull.Value))
        ' The time of day is dropped, and the date is written as yyyy-MM-dd.
        Assert.Equal("2026-03-05", AjustaData(New Date(2026, 3, 5, 14, 0, 0)))
    End Sub

    <Fact>
    Public Sub ProcuraCampoBD1SemLinhaESqlInvalido()
        Prepara()
        ' These are the provider and connection globals that ProcuraCampoBD1 works with.
        ProvedorDados = "SqlServerStandIn"
        ConexaoDados = "Data Source=" & C("C:\Ms\MisterChefNet\Dados\MisterChefNet.db")
        Retorno1 = "anterior"
        ' A query with no rows still returns True, but it clears Retorno1 to "".
        Assert.True(ProcuraCampoBD1("Loja", ConexaoDados, "SELECT [Loja] FROM [Caixa XML Enviado]", False))
        Assert.Equal("", Retorno1)
        ' Invalid SQL returns False and writes one row to [Log de Erros].
        Assert.False(ProcuraCampoBD1("Loja", ConexaoDados, "SELECT FROM [Caixa XML Enviado]", False))
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM [Log de Erros]"))
    End Sub
End Class
