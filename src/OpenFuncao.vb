''' <summary>
''' The suite's shared routines that this program calls: settings, messages, text and number
''' formatting, and the store database.
''' </summary>
Public Module OpenFuncao
    ''' <summary>Caption of the program's message boxes.</summary>
    Public paf_nome As String = "EnviaCaixasNet"
    Public arqConfig As String = "C:\Ms\MisterChefNet\MisterChefNet.ini"
    ''' <summary>Name of the running routine, reported with its errors.</summary>
    Public RotinaErro As String = ""
    Public Retorno1 As String = ""
    Public Retorno2 As String = ""
    ''' <summary>Ends each line of a text file, such as a resend request.</summary>
    Public PulaLinhaImpressao As String = vbCrLf

    Public ConfigLoja As String = ""
    Public CaixaNumero As String = ""
    Public ConfigEnderecoFTP As String = ""
    Public ConfigUsuarioFTP As String = ""
    Public ConfigPaswordFTP As String = ""
    Public Config_Caixa_Subdiretorio_FTP As String = ""
    Public Config_Caixa_Copia_2_FTP As Boolean
    Public Config_Caixa_Copia_Subdiretorio_2_FTP As Boolean
    Public Config_Caixa_Copia_3_FTP As Boolean
    Public Config_Caixa_Copia_Subdiretorio_3_FTP As Boolean
    Public Config_MultiLojas_Grupo_Franquia As String = ""
    Public TemWEB As Boolean
    ''' <summary>Connection strings of the store database, opened with the ProvedorDados provider.</summary>
    Public ConexaoDados As String = ""
    Public ConexaoDadosLocal As String = ""
    Public ProvedorDados As String = "System.Data.SqlClient"

    ''' <summary>
    ''' Reads the settings file once into the Config* values and the connections. Without the file
    ''' the user is told (unless Silencioso) and the result is False.
    ''' </summary>
    Public Function ConfiguracaoMrCHEF(ByVal Silencioso As Boolean) As Boolean
        If Not IO.File.Exists(arqConfig) Then
            If Not Silencioso Then MontaMsgBox("Arquivo de configuração " & arqConfig & " não encontrado !", 3, paf_nome)
            Return False
        End If
        Dim texto As String = LeArquivoTexto(arqConfig, True)
        ConfigLoja = LeValorIni(texto, "Dados do Cliente", "Loja", "1")
        CaixaNumero = LeValorIni(texto, "Dados do Cliente", "Caixa", "1")
        ConfigEnderecoFTP = LeValorIni(texto, "Geral", "Endereco FTP", "")
        ConfigUsuarioFTP = LeValorIni(texto, "Geral", "Usuario FTP", "")
        ConfigPaswordFTP = LeValorIni(texto, "Geral", "Senha FTP", "")
        Config_Caixa_Subdiretorio_FTP = LeValorIni(texto, "Geral", "Subdiretorio FTP", "")
        Config_Caixa_Copia_2_FTP = CBool(LeValorIni(texto, "Geral", "Copia 2 FTP", "0"))
        Config_Caixa_Copia_Subdiretorio_2_FTP = CBool(LeValorIni(texto, "Geral", "Copia Subdiretorio 2 FTP", "0"))
        Config_Caixa_Copia_3_FTP = CBool(LeValorIni(texto, "Geral", "Copia 3 FTP", "0"))
        Config_Caixa_Copia_Subdiretorio_3_FTP = CBool(LeValorIni(texto, "Geral", "Copia Subdiretorio 3 FTP", "0"))
        Config_MultiLojas_Grupo_Franquia = LeValorIni(texto, "Geral", "Grupo Franquia", "")
        TemWEB = CBool(LeValorIni(texto, "Geral", "Tem WEB", "0"))
        ProvedorDados = LeValorIni(texto, "Geral", "Provedor Dados", "System.Data.SqlClient")
        ConexaoDados = LeValorIni(texto, "Geral", "Conexao Dados", "")
        ConexaoDadosLocal = LeValorIni(texto, "Geral", "Conexao Dados Local", ConexaoDados)
        Return True
    End Function

    ''' <summary>The key's value in the INI file, or Padrao when the file, section or key is missing.</summary>
    Public Function LeDadoArquivoIni(ByVal Secao As String, ByVal Chave As String, ByVal Padrao As String, ByVal Arquivo As String) As String
        If Not IO.File.Exists(Arquivo) Then Return Padrao
        Return LeValorIni(LeArquivoTexto(Arquivo, True), Secao, Chave, Padrao)
    End Function

    Private Function LeValorIni(ByVal Texto As String, ByVal Secao As String, ByVal Chave As String, ByVal Padrao As String) As String
        Dim naSecao As Boolean = False
        For Each linha As String In Split(Replace(Texto, vbCr, ""), vbLf)
            linha = Trim(linha)
            If linha.StartsWith("[") Then
                naSecao = String.Equals(linha, "[" & Secao & "]", StringComparison.OrdinalIgnoreCase)
            ElseIf naSecao AndAlso InStr(linha, "=") > 0 AndAlso String.Equals(Trim(Split(linha, "=", 2)(0)), Chave, StringComparison.OrdinalIgnoreCase) Then
                Return Trim(Split(linha, "=", 2)(1))
            End If
        Next
        Return Padrao
    End Function

    ''' <summary>Message box kinds: 1 information, 2 exclamation, 3 error.</summary>
    Public Sub MontaMsgBox(ByVal Texto As String, ByVal Tipo As Integer, ByVal Titulo As String)
        Dim estilo As MsgBoxStyle = MsgBoxStyle.OkOnly
        Select Case Tipo
            Case 1 : estilo = MsgBoxStyle.Information
            Case 2 : estilo = MsgBoxStyle.Exclamation
            Case 3 : estilo = MsgBoxStyle.Critical
        End Select
        MsgBox(Texto, estilo, Titulo)
    End Sub

    ''' <summary>Shows an error of the routine named in RotinaErro.</summary>
    Public Sub MontaMsgErro(ByVal Texto As String, ByVal MostraMsg As Boolean)
        If MostraMsg Then MontaMsgBox("Erro na rotina " & RotinaErro & ": " & Texto, 3, paf_nome)
    End Sub

    ''' <summary>Records the error, its routine and time in the store database; never throws.</summary>
    Public Sub MontaInsertErro(ByVal Texto As String)
        Try
            Using comando As Common.DbCommand = CriaComando(ConexaoDados, "INSERT INTO [Log de Erros] ([Rotina], [Erro], [Data/Hora]) VALUES (@Rotina, @Erro, @DataHora)")
                AdicionaParametro(comando, "@Rotina", RotinaErro)
                AdicionaParametro(comando, "@Erro", Texto)
                AdicionaParametro(comando, "@DataHora", Now)
                comando.ExecuteNonQuery()
                comando.Connection.Close()
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The file's text, or "" when it can't be read.</summary>
    Public Function LeArquivoTexto(ByVal Arquivo As String, ByVal MostraErro As Boolean) As String
        Try
            Return IO.File.ReadAllText(Arquivo, System.Text.Encoding.Default)
        Catch ex As Exception
            MontaMsgErro(ex.Message, MostraErro)
            Return ""
        End Try
    End Function

    ''' <summary>The value as a Double; 0 for Nothing, blank or non-numeric text.</summary>
    Public Function CDbl2(ByVal Valor As Object) As Double
        Double.TryParse(Convert.ToString(Valor), Globalization.NumberStyles.Any, Nothing, CDbl2)
    End Function

    ''' <summary>The number zero-padded to Tamanho digits (12, 4 gives "0012"), with Decimais decimals.</summary>
    Public Function Formata_Numero_Fixo(ByVal Valor As Object, ByVal Tamanho As Integer, ByVal Decimais As Integer) As String
        Dim formato As String = New String("0"c, Tamanho)
        If Decimais > 0 Then formato = formato & "." & New String("0"c, Decimais)
        Return CDbl2(Valor).ToString(formato, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The number as a SQL literal.</summary>
    Public Function crtNumero(ByVal Valor As Object) As String
        Return CDbl2(Valor).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The date as a SQL literal, 'yyyy-MM-dd'.</summary>
    Public Function crtData(ByVal Data As Object) As String
        Return "'" & AjustaData(Data) & "'"
    End Function

    ''' <summary>The date as "yyyy-MM-dd", which sorts as text.</summary>
    Public Function AjustaData(ByVal Data As Object) As String
        Return CDate(Data).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Makes sure the XML report folder and its Enviados exist; False when it can't.</summary>
    Public Function VerificaDiretorioXML() As Boolean
        Try
            IO.Directory.CreateDirectory("C:\Ms\MisterChefNet\Dados\XML\Enviados\")
            Return True
        Catch ex As Exception
            MontaMsgErro(ex.Message, True)
            Return False
        End Try
    End Function

    ''' <summary>Runs Comando and puts the first row's Campo in Retorno1 ("" for no row or NULL).</summary>
    Public Function ProcuraCampoBD1(ByVal Campo As String, ByVal Conexao As String, ByVal Comando As String, ByVal MostraErro As Boolean) As Boolean
        Return ProcuraCampoBD(Campo, Nothing, Conexao, Comando, MostraErro)
    End Function

    ''' <summary>As ProcuraCampoBD1, with Campo2 in Retorno2; False when the query fails.</summary>
    Public Function ProcuraCampoBD(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Conexao As String, ByVal Comando As String, ByVal MostraErro As Boolean) As Boolean
        Retorno1 = ""
        Retorno2 = ""
        Try
            Using leitor As Common.DbDataReader = CriaComando(Conexao, Comando).ExecuteReader(CommandBehavior.CloseConnection)
                If leitor.Read() Then
                    Retorno1 = Convert.ToString(leitor(Campo1))
                    If Campo2 IsNot Nothing Then Retorno2 = Convert.ToString(leitor(Campo2))
                End If
            End Using
            Return True
        Catch ex As Exception
            MontaMsgErro(ex.Message, MostraErro)
            MontaInsertErro(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>Records a report sent to the franchise (Weekly False for a day, True for a week).</summary>
    Public Function CaixaXMLEnviadoInsert(ByVal Conexao As String, ByVal Data As Object, ByVal Weekly As Boolean, ByVal Loja As Object) As Boolean
        Try
            Using comando As Common.DbCommand = CriaComando(Conexao, "INSERT INTO [Caixa XML Enviado] ([Data], [Weekly], [Loja]) VALUES (@Data, @Weekly, @Loja)")
                AdicionaParametro(comando, "@Data", CDate(Data).Date)
                AdicionaParametro(comando, "@Weekly", Weekly)
                AdicionaParametro(comando, "@Loja", CInt(Loja))
                comando.ExecuteNonQuery()
                comando.Connection.Close()
            End Using
            Return True
        Catch ex As Exception
            MontaMsgErro(ex.Message, True)
            MontaInsertErro(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>A command on an open connection, made by the ProvedorDados provider.</summary>
    Private Function CriaComando(ByVal Conexao As String, ByVal Sql As String) As Common.DbCommand
        Dim fabrica As Common.DbProviderFactory = Common.DbProviderFactories.GetFactory(ProvedorDados)
        Dim comando As Common.DbCommand = fabrica.CreateCommand()
        comando.Connection = fabrica.CreateConnection()
        comando.Connection.ConnectionString = Conexao
        comando.Connection.Open()
        comando.CommandText = Sql
        Return comando
    End Function

    Private Sub AdicionaParametro(ByVal Comando As Common.DbCommand, ByVal Nome As String, ByVal Valor As Object)
        Dim parametro As Common.DbParameter = Comando.CreateParameter()
        parametro.ParameterName = Nome
        parametro.Value = Valor
        Comando.Parameters.Add(parametro)
    End Sub
End Module
