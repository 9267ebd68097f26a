Namespace Global.ClassesMisterChefNet
    ''' <summary>
    ''' The suite's internet routines that this program calls: FTP transfers with the central office
    ''' (passive mode, Host as "name" or "name:port") and the franchise's XML web service.
    ''' </summary>
    Public Class ClassesInternet

        ''' <summary>Makes sure the local closing folders that the resend and the upload use exist.</summary>
        Public Sub CaminhoImportacao()
            IO.Directory.CreateDirectory("C:\Ms\MisterChefNet\Dados\Fechamentos\Pendentes\Solicitacao\")
            IO.Directory.CreateDirectory("C:\Ms\MisterChefNet\Dados\Fechamentos\Enviados\Solicitacao\")
        End Sub

        Private Function PedidoFTP(ByVal Host As String, ByVal Usuario As String, ByVal Senha As String, ByVal Caminho As String, ByVal Metodo As String) As Net.FtpWebRequest
            Dim pedido As Net.FtpWebRequest = CType(Net.WebRequest.Create("ftp://" & Host & "/" & Caminho.TrimStart("/"c)), Net.FtpWebRequest)
            pedido.Method = Metodo
            pedido.Credentials = New Net.NetworkCredential(Usuario, Senha)
            pedido.UsePassive = True
            pedido.UseBinary = True
            pedido.KeepAlive = False
            Return pedido
        End Function

        Private Function LeRespostaFTP(ByVal Pedido As Net.FtpWebRequest) As String
            Using resposta As Net.WebResponse = Pedido.GetResponse(), leitor As New IO.StreamReader(resposta.GetResponseStream())
                Return leitor.ReadToEnd()
            End Using
        End Function

        ''' <summary>Uploads Arquivo into the remote Pasta under its own name; False when it fails.</summary>
        Public Function UploadArquivoFTP(ByVal Host As String, ByVal Usuario As String, ByVal Senha As String, ByVal Pasta As String, ByVal Arquivo As String, ByVal MostraErro As Boolean) As Boolean
            Try
                Dim nome As String = Arquivo.Substring(Arquivo.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
                Dim conteudo As Byte() = IO.File.ReadAllBytes(Arquivo)
                Dim pedido As Net.FtpWebRequest = PedidoFTP(Host, Usuario, Senha, Pasta & "/" & nome, Net.WebRequestMethods.Ftp.UploadFile)
                pedido.ContentLength = conteudo.Length
                Using envio As IO.Stream = pedido.GetRequestStream()
                    envio.Write(conteudo, 0, conteudo.Length)
                End Using
                pedido.GetResponse().Close()
                Return True
            Catch ex As Exception
                OpenFuncao.MontaMsgErro(ex.Message, MostraErro)
                Return False
            End Try
        End Function

        ''' <summary>True when the remote file exists with Tamanho bytes, read from its LIST line.</summary>
        Public Function ValidaFileOK(ByVal Host As String, ByVal Usuario As String, ByVal Senha As String, ByVal Pasta As String, ByVal NomeArquivo As String, ByVal Tamanho As Object, ByVal Mensagem As String) As Boolean
            Try
                For Each linha As String In Split(LeRespostaFTP(PedidoFTP(Host, Usuario, Senha, Pasta, Net.WebRequestMethods.Ftp.ListDirectoryDetails)), vbLf)
                    Dim partes As String() = linha.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If partes.Length >= 9 AndAlso partes(partes.Length - 1) = NomeArquivo Then
                        Return OpenFuncao.CDbl2(partes(4)) = OpenFuncao.CDbl2(Tamanho)
                    End If
                Next
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Downloads each remote file that matches Padrao into PastaLocal. True when that went
        ''' through, also when there was nothing to fetch; False on a failure.
        ''' </summary>
        Public Function DownloadFileFTP(ByVal PastaLocal As String, ByVal Pasta As String, ByVal Host As String, ByVal Usuario As String, ByVal Senha As String, ByVal Padrao As String, ByVal MostraErro As Boolean, ByVal Sobrescreve As Boolean, ByVal ApagaRemoto As Boolean) As Boolean
            Return BaixaArquivosFTP(PastaLocal, Pasta, Host, Usuario, Senha, Padrao, MostraErro, ApagaRemoto) >= 0
        End Function

        ''' <summary>The same download as DownloadFileFTP; True only when it fetched a file.</summary>
        Public Function SiteDownloadGenerico(ByVal Host As String, ByVal Usuario As String, ByVal Senha As String, ByVal Pasta As String, ByVal PastaLocal As String, ByVal Padrao As String, ByVal MostraErro As Boolean, ByVal Sobrescreve As Boolean, ByVal ApagaRemoto As Boolean) As Boolean
            Return BaixaArquivosFTP(PastaLocal, Pasta, Host, Usuario, Senha, Padrao, MostraErro, ApagaRemoto) > 0
        End Function

        ''' <summary>
        ''' The number of files fetched, or -1 on a failure. An existing local file is overwritten;
        ''' with ApagaRemoto each fetched file is removed from the server once stored.
        ''' </summary>
        Private Function BaixaArquivosFTP(ByVal PastaLocal As String, ByVal Pasta As String, ByVal Host As String, ByVal Usuario As String, ByVal Senha As String, ByVal Padrao As String, ByVal MostraErro As Boolean, ByVal ApagaRemoto As Boolean) As Integer
            Try
                Dim baixados As Integer = 0
                For Each nome As String In Split(LeRespostaFTP(PedidoFTP(Host, Usuario, Senha, Pasta, Net.WebRequestMethods.Ftp.ListDirectory)), vbLf)
                    nome = nome.Trim()
                    nome = nome.Substring(nome.LastIndexOf("/"c) + 1)
                    If nome = "" OrElse Not LCase(nome) Like LCase(Padrao) Then Continue For
                    Using resposta As Net.WebResponse = PedidoFTP(Host, Usuario, Senha, Pasta & "/" & nome, Net.WebRequestMethods.Ftp.DownloadFile).GetResponse(), destino As New IO.FileStream(PastaLocal & nome, IO.FileMode.Create)
                        resposta.GetResponseStream().CopyTo(destino)
                    End Using
                    If ApagaRemoto Then PedidoFTP(Host, Usuario, Senha, Pasta & "/" & nome, Net.WebRequestMethods.Ftp.DeleteFile).GetResponse().Close()
                    baixados = baixados + 1
                Next
                Return baixados
            Catch ex As Exception
                OpenFuncao.MontaMsgErro(ex.Message, MostraErro)
                Return -1
            End Try
        End Function

        ''' <summary>Sends a daily report to the franchise web service; True only when it was accepted.</summary>
        Public Function CaixaEnviaDayXML(ByVal Grupo As String, ByVal Xml As String) As Boolean
            Return EnviaXML("Daily", Grupo, Xml)
        End Function

        ''' <summary>Sends a weekly report to the franchise web service; True only when it was accepted.</summary>
        Public Function CaixaEnviaWeeklyXML(ByVal Grupo As String, ByVal Xml As String) As Boolean
            Return EnviaXML("Weekly", Grupo, Xml)
        End Function

        ''' <summary>Posts the report to [Envio XML] Endereco + Tipo; a refusal is shown with the service's reason.</summary>
        Private Function EnviaXML(ByVal Tipo As String, ByVal Grupo As String, ByVal Xml As String) As Boolean
            Dim endereco As String = OpenFuncao.LeDadoArquivoIni("Envio XML", "Endereco", "", OpenFuncao.arqConfig)
            Try
                Using cliente As New Net.WebClient
                    cliente.Encoding = System.Text.Encoding.UTF8
                    cliente.Headers(Net.HttpRequestHeader.ContentType) = "text/xml; charset=utf-8"
                    cliente.UploadString(endereco.TrimEnd("/"c) & "/" & Tipo & "?grupo=" & Uri.EscapeDataString(Grupo), Xml)
                End Using
                Return True
            Catch ex As Net.WebException
                Dim motivo As String = ex.Message
                If ex.Response IsNot Nothing Then motivo = New IO.StreamReader(ex.Response.GetResponseStream()).ReadToEnd()
                OpenFuncao.MontaMsgBox("Relatório " & Tipo & " XML não aceito: " & motivo, 3, OpenFuncao.paf_nome)
                Return False
            End Try
        End Function
    End Class
End Namespace
