''' <summary>The resend, the upload and the two FTP buttons: a pass of the form's own handlers against the central FTP server.</summary>
Public Class FtpTests
    ''' <summary>
    ''' Ends with a separator so that "Pendentes/", "Enviados/" and file names can be joined by
    ''' plain concatenation. C places it under the drive folder.
    ''' </summary>
    Private ReadOnly Fechamentos As String = C("C:\Ms\MisterChefNet\Dados\Fechamentos\")

    ''' <summary>Creates folders, or files with their text, on the FTP server.</summary>
    Private Sub NoServidor(ParamArray caminhos As String())
        ' An entry without "=" is a folder path and is created whole. An entry "path=text" creates
        ' only the parent folder of path and then writes the text. For example, "lojas/A.zip=abc"
        ' creates lojas and writes the 3 bytes "abc" to lojas/A.zip.
        For Each caminho In caminhos
            Dim partes = Split(caminho, "=")
            IO.Directory.CreateDirectory(IO.Path.Combine(FtpRaiz, If(partes.Length > 1, IO.Path.GetDirectoryName(partes(0)), partes(0))))
            If partes.Length > 1 Then IO.File.WriteAllText(IO.Path.Combine(FtpRaiz, partes(0)), partes(1))
        Next
    End Sub

    Private Sub Arquivo(ByVal caminho As String, ByVal texto As String)
        ' The parent folder is created first because WriteAllText fails on a missing folder.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(caminho))
        IO.File.WriteAllText(caminho, texto)
    End Sub

    <Fact>
    Public Sub EnviaPendentesParaACentralEAsCopias()
        ' These two settings make the test expect every file in three places: lojas/, the
        ' lojas/sub subfolder, and lojas/2FTP/. The target folders must already exist on the
        ' server.
        Prepara("Copia 2 FTP=1", "Subdiretorio FTP=sub")
        ' The empty request folder lets the request download succeed. Without it the run shows the
        ' "Erro ao baixar arquivos de solicitação" box, as the next test expects.
        NoServidor("lojas/sub", "lojas/2FTP", "lojas/12/Solicitacao/3")
        Dim nomes = {"LJ0012CX003DT01122026No0001Per01.zip", "LJ0012CX003DT02122026No0002Per01.zip", "LJ0012CX003DT03122026No0003Per01.zip"}
        For Each nome In nomes
            Arquivo(Fechamentos & "Pendentes/" & nome, "conteudo de " & nome)
        Next
        ' The empty result means no message box and also no "(retornou)" line, so the handler
        ' ended the process instead of returning.
        Assert.Equal("", Roda("Timer1_Tick", "lojas"))
        For Each nome In nomes
            For Each pasta In {"lojas/", "lojas/sub/", "lojas/2FTP/"}
                Assert.Equal("conteudo de " & nome, IO.File.ReadAllText(FtpRaiz & "/" & pasta & nome))
            Next
            ' After a successful upload, the file is moved from Pendentes to Enviados with its
            ' content unchanged.
            Assert.False(IO.File.Exists(Fechamentos & "Pendentes/" & nome))
            Assert.Equal("conteudo de " & nome, IO.File.ReadAllText(Fechamentos & "Enviados/" & nome))
        Next
    End Sub

    <Fact>
    Public Sub FalhaNoEnvioDeixaOArquivoEmPendentes()
        ' No server folders are created, so both the request download and the upload fail.
        Prepara()
        Arquivo(Fechamentos & "Pendentes/LJ0012CX003DT01122026No0001Per01.zip", "z")
        Dim saida = Roda("Timer1_Tick", "lojas")
        Assert.Contains("[EnviaCaixasNet] Erro ao baixar arquivos de solicitação !" & vbLf, saida)
        ' EndsWith checks that the upload error is the last thing printed. No "(retornou)" follows
        ' it.
        Assert.EndsWith("[EnviaCaixasNet] Erro ao enviar arquivo para o FTP" & vbLf, saida)
        ' The file stays in Pendentes, so a later tick can retry it.
        Assert.True(IO.File.Exists(Fechamentos & "Pendentes/LJ0012CX003DT01122026No0001Per01.zip"))
    End Sub

    <Fact>
    Public Sub ValidaFileOKComparaOTamanhoNoServidor()
        Prepara()
        NoServidor("lojas/A.zip=abc")
        ' The host is read from the written settings, the same way the program reads it.
        Dim host = LeDadoArquivoIni("Geral", "Endereco FTP", "", C(OpenFuncao.arqConfig))
        Dim internet As New ClassesMisterChefNet.ClassesInternet
        ' Only a size match passes. "abc" is 3 bytes, so "3" is true and "4" is false. A missing
        ' B.zip is false even with the right size.
        Assert.True(internet.ValidaFileOK(host, "caixa", "caixa", "lojas", "A.zip", "3", ""))
        Assert.False(internet.ValidaFileOK(host, "caixa", "caixa", "lojas", "A.zip", "4", ""))
        Assert.False(internet.ValidaFileOK(host, "caixa", "caixa", "lojas", "B.zip", "3", ""))
    End Sub

    <Fact>
    Public Sub ReenviaOFechamentoSolicitado()
        Prepara()
        ' Each request file holds a closing number followed by CRLF: 45 and 46.
        NoServidor("lojas/12/Solicitacao/3/LJ0012CX003A.txt=45" & vbCrLf, "lojas/12/Solicitacao/3/LJ0012CX003B.txt=46" & vbCrLf)
        ' Only closing 45 is in the database and has a local zip. That is why 46 produces the
        ' not-found message below.
        Sql("INSERT INTO [Fechamento de Caixa] VALUES (12, 3, 45, '2026-12-01 08:00:00', 1)")
        Arquivo(Fechamentos & "LJ0012CX003DT01122026No0045Per01.zip", "fechamento 45")
        Dim saida = Roda("Timer1_Tick", "lojas")
        Assert.Equal("[EnviaCaixasNet] A central solicitou o reenvio do fechamento nº 46 do caixa 3 e o mesmo não foi encontrado. Entre em contato com seu representante !" & vbLf, saida)
        Assert.Equal("fechamento 45", IO.File.ReadAllText(FtpRaiz & "/lojas/LJ0012CX003DT01122026No0045Per01.zip"))
        ' The satisfied request A goes to Enviados/Solicitacao. The unmet request B goes to
        ' Pendentes/Solicitacao. Both are removed from the server.
        Assert.True(IO.File.Exists(Fechamentos & "Enviados/Solicitacao/LJ0012CX003A.txt"))
        Assert.True(IO.File.Exists(Fechamentos & "Pendentes/Solicitacao/LJ0012CX003B.txt"))
        Assert.Empty(IO.Directory.GetFiles(FtpRaiz & "/lojas/12/Solicitacao/3"))
    End Sub

    <Fact>
    Public Sub BotaoFtpEnviaMandaOArquivoFixo()
        Prepara()
        NoServidor("96700001")
        Arquivo(Fechamentos & "Pendentes/LJ01CX01DT1209No0002.zip", "fixo")
        ' Unlike Timer1_Tick, this handler returns normally, so "(retornou)" follows the message.
        Assert.Equal("[EnviaCaixasNet] Enviado !!!" & vbLf & "(retornou)" & vbLf, Roda("Button2_Click", "lojas"))
        Assert.Equal("fixo", IO.File.ReadAllText(FtpRaiz & "/96700001/LJ01CX01DT1209No0002.zip"))
    End Sub

    <Fact>
    Public Sub BotaoFtpRecebeBaixaOsZipsParaC()
        Prepara()
        ' Two .zip files and one .txt file are placed in the folder the button reads.
        NoServidor("database/96700001/A.zip=a", "database/96700001/B.zip=b", "database/96700001/C.txt=c")
        Assert.Equal("[EnviaCaixasNet] Recebido !!!" & vbLf & "(retornou)" & vbLf, Roda("Button1_Click", "lojas"))
        Assert.Equal("a", IO.File.ReadAllText(C("C:\A.zip")))
        Assert.Equal("b", IO.File.ReadAllText(C("C:\B.zip")))
        ' Only the .zip files are downloaded to the root of C: and removed from the server. C.txt
        ' is left in place.
        Assert.Equal({"C.txt"}, IO.Directory.GetFiles(FtpRaiz & "/database/96700001").Select(Function(f) IO.Path.GetFileName(f)))
    End Sub
End Class
