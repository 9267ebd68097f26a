''' <summary>
''' What the tests share: the drive stand-in (ECN_DRIVE, its files in ECN_DATA), the central FTP server's folder (ECN_FTP),
''' the franchise web service's folder (ECN_XML), the sample settings and schema (ECN_SRC), all set
''' by tests/run, and the runner started as a child process.
''' </summary>
Public Module Ambiente
    Public ReadOnly Drive As String = Environment.GetEnvironmentVariable("ECN_DRIVE")
    Public ReadOnly FtpRaiz As String = Environment.GetEnvironmentVariable("ECN_FTP")
    Public ReadOnly XmlRaiz As String = Environment.GetEnvironmentVariable("ECN_XML")

    ''' <summary>A Windows path of the program, as reached through the drive stand-in.</summary>
    Public Function C(ByVal caminho As String) As String
        Return IO.Path.Combine(Drive, caminho.Replace("\", "/"))
    End Function

    ''' <summary>Empties the drive, the FTP server and the web service's folder, then writes the sample
    ''' settings with the given "Key=Value" changes and creates the database from the schema.</summary>
    Public Sub Prepara(ParamArray ajustes As String())
        For Each pasta In {Environment.GetEnvironmentVariable("ECN_DATA"), FtpRaiz, XmlRaiz}
            IO.Directory.Delete(pasta, True)
            IO.Directory.CreateDirectory(pasta)
        Next
        Dim fonte As String = Environment.GetEnvironmentVariable("ECN_SRC")
        Dim ini As String = IO.File.ReadAllText(IO.Path.Combine(fonte, "MisterChefNet.ini"))
        For Each ajuste In ajustes
            ini = Text.RegularExpressions.Regex.Replace(ini, "(?m)^" & Split(ajuste, "=")(0) & "=.*$", Function(m) ajuste)
        Next
        IO.Directory.CreateDirectory(C("C:\Ms\MisterChefNet\Dados"))
        IO.File.WriteAllText(C(OpenFuncao.arqConfig), ini)
        Sql(IO.File.ReadAllText(IO.Path.Combine(fonte, "EnviaCaixasNet.sql")))
    End Sub

    ''' <summary>Runs a command on the test database through the SQL Server stand-in, with the
    ''' values as @p0, @p1...; returns the first value of the first row.</summary>
    Public Function Sql(ByVal comando As String, ParamArray valores As Object()) As Object
        Dim fabrica = Data.Common.DbProviderFactories.GetFactory("SqlServerStandIn")
        Using conexao = fabrica.CreateConnection(), cmd = fabrica.CreateCommand()
            conexao.ConnectionString = "Data Source=" & C("C:\Ms\MisterChefNet\Dados\MisterChefNet.db")
            conexao.Open()
            cmd.Connection = conexao
            cmd.CommandText = comando
            For i = 0 To valores.Length - 1
                Dim parametro = cmd.CreateParameter()
                parametro.ParameterName = "@p" & i
                parametro.Value = valores(i)
                cmd.Parameters.Add(parametro)
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Starts the runner with these arguments in the drive stand-in.</summary>
    Public Function Inicia(ParamArray args As String()) As Process
        Dim partida As New ProcessStartInfo("mono", "--debug """ & GetType(Ambiente).Assembly.Location & """ " & String.Join(" ", args.Select(Function(a) """" & a & """")))
        partida.WorkingDirectory = Drive
        partida.UseShellExecute = False
        partida.RedirectStandardInput = True
        partida.RedirectStandardOutput = True
        partida.StandardOutputEncoding = Text.Encoding.UTF8
        Return Process.Start(partida)
    End Function

    ''' <summary>Runs the runner to its end and returns what it printed: the message boxes, one a line.</summary>
    Public Function Roda(ParamArray args As String()) As String
        Using processo = Inicia(args)
            Dim leitura = processo.StandardOutput.ReadToEndAsync()
            If Not processo.WaitForExit(180000) Then processo.Kill()
            Return leitura.Result
        End Using
    End Function
End Module
