' Runs once after the form loads and pushes a store's cash-closing data to remote servers. The
' mode depends on whether the Envioxml.txt marker file exists. Without the marker, the form
' answers resend requests downloaded by FTP by copying the requested closing zips into the pending
' folder. It then uploads every pending zip to the licensed FTP directory and its optional copy
' targets, and archives each one. With the marker, daily and weekly sales summaries are built as
' XML from the local database, posted through ClassesInternet and recorded as sent;
' CaixaTextoDayXML must run before CaixaTextoWeeklyXML because it creates the shared DataSet.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO

Public Class Frm_Envia_Caixas
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Util.File.tranca is tried on EnviaCaixasNet.txt. A False result is treated as another
        ' copy already running, so the message is shown and End stops this process before the form
        ' appears.
        If Not Util.File.tranca("c:\ms\misterchefnet\EnviaCaixasNet.txt") Then
            MsgBox("Outra instância do aplicativo [EnviaCaixasNet] está em execução !", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, OpenFuncao.paf_nome)
            End
        End If
    End Sub

    ''' <summary>
    ''' Client for the FTP uploads, downloads, size checks and XML posts used by the sending
    ''' routines below; one instance serves the whole run.
    ''' </summary>
    Private OpenInternet As New ClassesMisterChefNet.ClassesInternet
    ''' <summary>
    ''' Set True by CaixaTextoDayXML once its SalesDetail table is in ds. CaixaTextoWeeklyXML reads
    ''' it to know it must drop that table, so that its own two tables land at indexes 0 and 1.
    ''' </summary>
    Dim dtDelete As Boolean = False
    ''' <summary>
    ''' DataSet shared by the XML routines and the ColunaValorADD helpers. It is created only in
    ''' CaixaTextoDayXML, so the weekly routine and the row helpers depend on the daily routine
    ''' running first.
    ''' </summary>
    Private ds As DataSet
    ''' <summary>
    ''' Daily SalesDetail table; it is ds.Tables(0) while the daily files are written, and
    ''' ColunaValorADD fills it.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Weekly ReportSummary table, with one row per week, reached as ds.Tables(0) by
    ''' ColunaValorADD1.
    ''' </summary>
    Private dt1 As DataTable
    ''' <summary>
    ''' Weekly SalesDetail table, with one row per day of the week, reached as ds.Tables(1) by
    ''' ColunaValorADD2.
    ''' </summary>
    Private dt2 As DataTable
    ''' <summary>
    ''' Marker file that switches the run into XML mode. Its presence is tested at load and again at
    ''' the tick, and it is deleted after a completed pass so the next start falls back to the FTP
    ''' zip mode.
    ''' </summary>
    Dim ArquivoXML As String = "C:\Ms\Misterchefnet\Envioxml.txt"
    ''' <summary>
    ''' Any failure escaping LoadFRM is swallowed here; LoadFRM reports its own errors.
    ''' </summary>
    Private Sub Frm_Envia_Caixas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadFRM()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gatekeeper for the run: checks the license, loads the configuration and only then arms
    ''' Timer1, so sending starts after the form is up. Returns True when it reaches the end. Each
    ''' fatal case uses End, which stops the process at once instead of returning False.
    ''' </summary>
    Private Function LoadFRM() As Boolean
        LoadFRM = False

        Try


            Dim SegurancaInterna As New ClassesMisterChefNet.ClasseSegurancaInterna
            Dim versao_licenca As String
            ' An empty result is treated as a missing license file, and a result starting with
            ' Erro is shown as the error text itself. Any other text is handed to AtribuiLicenca.
            versao_licenca = SegurancaInterna.VerificaSeguranca()

            If versao_licenca = "" Then
                MsgBox("Arquivo de Licença nao encontrado !", 16, "Licenca")
                ' End right after Application.Exit stops the process immediately, so the
                ' configuration and timer steps below never run without a license.
                Windows.Forms.Application.Exit()
                End

            ElseIf Mid(versao_licenca, 1, 4) = "Erro" Then
                MsgBox(versao_licenca, 16, "Licenca")
                Windows.Forms.Application.Exit()
                End

            Else
                ' AtribuiLicenca takes the license text and this form; a False result ends the
                ' process.
                If Not AtribuiLicenca(versao_licenca, Me) Then
                    End
                End If

            End If


            '----------------------------

            If Not OpenFuncao.ConfiguracaoMrCHEF(False) Then
                End
            End If
            '----------------------------
            If System.IO.File.Exists(ArquivoXML) Then
                ' XML mode needs no FTP license directory. The work itself is left to the timer,
                ' which fires after loading has finished.
                pbar.Position = 0
                Timer1.Enabled = True
            Else
                ' FTP mode needs Licenca_DiretorioSite, the remote root for every download and
                ' upload path. An empty value means nothing can be sent, so the process ends with
                ' a warning.
                If Licenca_DiretorioSite <> "" Then
                    pbar.Position = 0
                    Timer1.Enabled = True
                Else
                    MsgBox("Não foi encontrada a licença para envio de arquivos !", 48, OpenFuncao.paf_nome)
                    End
                End If
            End If
            LoadFRM = True
        Catch ex As Exception
            ' Errors are both shown and logged through OpenFuncao, and the function returns False.
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' One-shot worker. The timer is disabled first because the routines call Application.DoEvents
    ''' inside their loops, which would otherwise let another Tick start a second, overlapping run.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Timer1.Enabled = False

            ' The marker file is checked again here rather than relying on the load-time result.
            ' In XML mode the weekly routine ends the process in its Finally block, and in FTP
            ' mode EnviaArquivoMDB does the same, so this tick is the last thing the program does.
            If System.IO.File.Exists(ArquivoXML) Then
                Call CaixaTextoDayXML()
                Call CaixaTextoWeeklyXML()
            Else
                ' The request check's result is not tested: pending zips are uploaded even when
                ' the request download or lookup failed.
                Call VerificaSolicitacaoMDB()
                Call EnviaArquivoMDB()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles resend requests from the central site. Each downloaded LJ*.txt holds a closing
    ''' counter, and the matching closing zip is looked up in the Fechamentos folder and copied into
    ''' Pendentes, where EnviaArquivoMDB will upload it. Returns True after all request files have
    ''' been seen, and False when the download or a database lookup fails.
    ''' </summary>
    Private Function VerificaSolicitacaoMDB() As Boolean
        VerificaSolicitacaoMDB = False

        Try
            Call OpenInternet.CaminhoImportacao()

            Dim ArquivoEnviado As System.IO.FileInfo
            Dim diretorio As System.IO.DirectoryInfo
            Dim Comando As String, Verifica As String, NomeArquivo As String
            Dim ok2 As Boolean

            Dim Dir_Envia As String = "C:\Ms\MisterChefNet\Dados\Fechamentos\"
            Dim Dir_Pendente As String = "C:\Ms\MisterChefNet\Dados\Fechamentos\Pendentes\Solicitacao\"
            ' The remote folder is Licenca_DiretorioSite/ConfigLoja/Solicitacao/CaixaNumero, and
            ' only *.txt files are fetched into the local Solicitacao pending folder. A failed
            ' download shows a message and returns False.
            If OpenInternet.DownloadFileFTP(Dir_Pendente, Licenca_DiretorioSite & "/" & OpenFuncao.ConfigLoja & "/Solicitacao/" & OpenFuncao.CaixaNumero, OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, "*.txt", False, True, True) = False Then
                OpenFuncao.MontaMsgBox("Erro ao baixar arquivos de solicitação !", 3, OpenFuncao.paf_nome)
                Exit Function
            End If
            Dim Dir_Envia1 As String = "C:\Ms\MisterChefNet\Dados\Fechamentos\Pendentes\"
            Dim Dir_Enviado As String = "C:\Ms\MisterChefNet\Dados\Fechamentos\Enviados\Solicitacao\"

            diretorio = New System.IO.DirectoryInfo(Dir_Pendente)

            ' Only files named LJ*.txt are treated as requests, even though every .txt file is
            ' downloaded.
            For Each ArquivoEnviado In diretorio.GetFiles("LJ*.txt")
                Comando = Nothing
                ' The file content is the requested closing counter. It may carry
                ' OpenFuncao.PulaLinhaImpressao, which is stripped before the counter is used in
                ' the zip name below.
                Verifica = OpenFuncao.LeArquivoTexto(ArquivoEnviado.FullName, False)

                ' When CDbl2 gives a value that VB reads as False, such as zero, the request is
                ' skipped and its file stays in the pending folder.
                If OpenFuncao.CDbl2(Verifica) Then

                    ' Selects the newest closing row for this cashier, store and counter. Its
                    ' opening date and period come back as Retorno1 and Retorno2 and feed the zip
                    ' name.
                    Comando = "SELECT "
                    Comando = Comando & vbTab & "[Data/Hora Abertura], "
                    Comando = Comando & vbTab & "[Período Abertura] "
                    Comando = Comando & "FROM " & " "
                    Comando = Comando & vbTab & "[Fechamento de Caixa] "
                    Comando = Comando & "WHERE "
                    Comando = Comando & vbTab & "[Nº Caixa] = " & OpenFuncao.crtNumero(OpenFuncao.CaixaNumero) & " AND [Loja] = " & OpenFuncao.crtNumero(OpenFuncao.ConfigLoja) & " AND [Contador] = " & OpenFuncao.crtNumero(Trim(Verifica)) & Space(1)
                    Comando = Comando & "ORDER BY "
                    Comando = Comando & vbTab & "[Data/Hora Abertura] "
                    Comando = Comando & "DESC"

                    ' A False return is a database failure and stops the whole function, leaving
                    ' this request file and any later ones unprocessed.
                    If OpenFuncao.ProcuraCampoBD("Data/Hora Abertura", "Período Abertura", OpenFuncao.ConexaoDadosLocal, Comando, False) Then
                        ' No matching closing: the user is told, and the request file is left in
                        ' place, so it is met again on the next run.
                        If OpenFuncao.Retorno1 = Nothing Then
                            MsgBox("A central solicitou o reenvio do fechamento nº " & OpenFuncao.CDbl2(Verifica) & " do caixa " & OpenFuncao.CaixaNumero & " e o mesmo não foi encontrado. Entre em contato com seu representante !", MsgBoxStyle.Exclamation, OpenFuncao.paf_nome)

                        Else
                            ' The zip name is tried first with the store number at width 4 and,
                            ' when that file is missing, once more at width 5. ok2 marks that the
                            ' second try has been made.
                            Dim i As Integer = 4
                            ok2 = False
next_arquivo:
                            ' Name pattern: LJ + store (width i) + CX + cashier (3) + DT + day
                            ' (2), month (2), year (4) + No + counter (4) + Per + period (2) +
                            ' .zip. It has to match how the closing zips in Dir_Envia are named.
                            NomeArquivo = "LJ" & OpenFuncao.Formata_Numero_Fixo(OpenFuncao.ConfigLoja, i, 0)
                            NomeArquivo = NomeArquivo & "CX" & OpenFuncao.Formata_Numero_Fixo(OpenFuncao.CaixaNumero, 3, 0)
                            NomeArquivo = NomeArquivo & "DT" & OpenFuncao.Formata_Numero_Fixo(CDate(OpenFuncao.Retorno1).Day, 2, 0)
                            NomeArquivo = NomeArquivo & OpenFuncao.Formata_Numero_Fixo(CDate(OpenFuncao.Retorno1).Month, 2, 0)
                            NomeArquivo = NomeArquivo & OpenFuncao.Formata_Numero_Fixo(CDate(OpenFuncao.Retorno1).Year, 4, 0)
                            NomeArquivo = NomeArquivo & "No" & OpenFuncao.Formata_Numero_Fixo(Replace(Verifica, OpenFuncao.PulaLinhaImpressao, ""), 4, 0)
                            NomeArquivo = NomeArquivo & "Per" & OpenFuncao.Formata_Numero_Fixo(OpenFuncao.Retorno2, 2, 0)
                            NomeArquivo = NomeArquivo & ".zip"


                            ' If the zip is found under Fechamentos, it is queued. If it is
                            ' missing on the first try, the name is retried with i = 5. If it is
                            ' missing on both tries, the user is warned and the loop skips to the
                            ' next request without moving its file.
                            If System.IO.File.Exists(Dir_Envia & NomeArquivo) Then
                                GoTo continua
                            Else
                                If ok2 = True Then
                                    MsgBox("A central solicitou o reenvio do arquivo " & NomeArquivo & " e o mesmo não foi encontrado. Entre em contato com seu representante !", MsgBoxStyle.Exclamation, OpenFuncao.paf_nome)
                                    GoTo next_move
                                Else
                                    ok2 = True
                                    i = 5
                                    GoTo next_arquivo
                                End If
                            End If


                            'verifica se o zip ja foi enviado
continua:
                            ' Copying into Pendentes is what queues the zip for EnviaArquivoMDB. A
                            ' copy already pending is left as it is, which also keeps File.Copy
                            ' from throwing on an existing target.
                            If Not System.IO.File.Exists(Dir_Envia1 & NomeArquivo) Then
                                System.IO.File.Copy(Dir_Envia & NomeArquivo, Dir_Envia1 & NomeArquivo)
                            End If
                            'apaga o existente para pd gravar outro
                            If System.IO.File.Exists(Dir_Enviado & ArquivoEnviado.Name) Then
                                System.IO.File.Delete(Dir_Enviado & ArquivoEnviado.Name)
                            End If
                            'copia o que foi baixado
                            If System.IO.File.Exists(Dir_Pendente & ArquivoEnviado.Name) Then
                                System.IO.File.Copy(Dir_Pendente & ArquivoEnviado.Name, Dir_Enviado & ArquivoEnviado.Name)
                            End If
                            'apaga o que foi baixado
                            If System.IO.File.Exists(Dir_Pendente & ArquivoEnviado.Name) Then
                                System.IO.File.Delete(Dir_Pendente & ArquivoEnviado.Name)
                            End If

                        End If
                    Else
                        VerificaSolicitacaoMDB = False
                        Exit Function
                    End If
                End If
' Label reached when a requested zip is missing under both name widths; it simply continues with
' the next request file.
next_move:
            Next

            VerificaSolicitacaoMDB = True

        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Uploads every LJ*.zip in Pendentes to the licensed FTP folder and then, per configuration,
    ''' to the Config_Caixa_Subdiretorio_FTP subfolder, 2FTP, 2FTP/sub, 3FTP and 3FTP/sub, in that
    ''' order. Each zip is moved to Enviados once its targets are done. An upload returning False
    ''' ends the process at once with the zip still pending, and the Finally block ends the process
    ''' after a normal finish too.
    ''' </summary>
    Private Sub EnviaArquivoMDB()

        Try
            ' Integrity check switch read from the config INI, defaulting to 1 (on). When it is
            ' on, each upload is followed by ValidaFileOK with the local file size.
            Dim valida_integridade_enviado As Boolean = CBool(OpenFuncao.LeDadoArquivoIni("Geral", "Integridade Arquivo Fechamento", "1", OpenFuncao.arqConfig))

            Dim ArquivoEnviado As IO.FileInfo
            Dim Dir_Envia_MDB As New IO.DirectoryInfo("C:\Ms\MisterChefNet\Dados\Fechamentos\Pendentes\")
            Dim Dir_Envia As String = "C:\Ms\MisterChefNet\Dados\Fechamentos\Pendentes\"
            Dim Dir_Enviado As String = "C:\Ms\MisterChefNet\Dados\Fechamentos\Enviados\"
            Dim arquivo_tamanho As String
            Dim Qnt_Arquivo As Integer = 0

            ' This first pass only counts the zips, to scale the progress bar; with 4 files, for
            ' example, the bar moves by 25 per file.
            For Each ArquivoEnviado In Dir_Envia_MDB.GetFiles("LJ*.zip")
                Qnt_Arquivo = Qnt_Arquivo + 1
            Next

            Dim i, Controle_Envia As Integer
            Controle_Envia = 0
            i = 0
            pbar.Position = 0
            '----------------------------------------------------
            For Each ArquivoEnviado In Dir_Envia_MDB.GetFiles("LJ*.zip")
                ' Retry counter for the size check, reset before each file and before each target.
                Controle_Envia = 0

Grava_MDB:
                ' Main target. After a failed size check this upload is repeated while
                ' Controle_Envia is 3 or less. The counter runs from 0 to 3, one step per retry,
                ' and at 4 the code moves on, so at most 5 uploads of the same file are made.
                ' After the last failed check the file is still treated as sent.
                If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite, Dir_Envia & ArquivoEnviado.Name, False) = False Then
                    OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o FTP", 3, OpenFuncao.paf_nome)
                    End
                End If

                If valida_integridade_enviado Then
                    If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                        ' FileLen gives the local byte count. It is kept in a String variable and
                        ' handed to ValidaFileOK along with the remote folder and file name.
                        arquivo_tamanho = FileLen(Dir_Envia & ArquivoEnviado.Name)
                    End If

                    If OpenInternet.ValidaFileOK(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite, ArquivoEnviado.Name, arquivo_tamanho, "") Then
                        GoTo escreve_cliente
                    Else
                        If Controle_Envia > 3 Then
                            GoTo escreve_cliente
                        Else
                            Controle_Envia = Controle_Envia + 1
                            GoTo Grava_MDB
                        End If
                    End If
                Else
                    GoTo escreve_cliente
                End If

' Every optional target below follows the same pattern: upload, an optional size check, and a
' retry until Controle_Envia reaches 3. Since the counter starts at 0, that allows at most 4
' uploads per target.
escreve_cliente:
                Controle_Envia = 0
escreveCLiente:
Grava_MDB_Cliente:
                ' The subfolder target is used only when Config_Caixa_Subdiretorio_FTP is not
                ' empty. The same name is also required by the 2FTP and 3FTP subfolder copies
                ' below.
                If OpenFuncao.Config_Caixa_Subdiretorio_FTP <> "" Then
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, Dir_Envia & ArquivoEnviado.Name, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o FTP " & Licenca_DiretorioSite & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, 3, OpenFuncao.paf_nome)
                        End
                    End If

                    If valida_integridade_enviado Then
                        If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                            arquivo_tamanho = FileLen(Dir_Envia & ArquivoEnviado.Name)
                        End If

                        If OpenInternet.ValidaFileOK(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, ArquivoEnviado.Name, arquivo_tamanho, "") Then
                            GoTo cliente_2
                        Else
                            If Controle_Envia >= 3 Then
                                Controle_Envia = 0
                                GoTo cliente_2
                            Else
                                Controle_Envia = Controle_Envia + 1
                                GoTo Grava_MDB_Cliente
                            End If
                        End If
                    Else
                        GoTo cliente_2
                    End If
                End If
cliente_2:
                Controle_Envia = 0
                ' The second copy goes under Licenca_DiretorioSite/2FTP when
                ' Config_Caixa_Copia_2_FTP is set.
                If OpenFuncao.Config_Caixa_Copia_2_FTP = True Then
Grava_MDB_2:
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "2FTP", Dir_Envia & ArquivoEnviado.Name, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o FTP " & Licenca_DiretorioSite & "/" & "2FTP", 3, OpenFuncao.paf_nome)
                        End
                    End If

                    If valida_integridade_enviado Then
                        If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                            arquivo_tamanho = FileLen(Dir_Envia & ArquivoEnviado.Name)
                        End If

                        If OpenInternet.ValidaFileOK(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "2FTP", ArquivoEnviado.Name, arquivo_tamanho, "") Then
                            GoTo cliente_2_sub
                        Else
                            If Controle_Envia >= 3 Then
                                Controle_Envia = 0
                                GoTo cliente_2_sub
                            Else
                                Controle_Envia = Controle_Envia + 1
                                GoTo Grava_MDB_2
                            End If
                        End If
                    Else
                        GoTo cliente_2_sub
                    End If
                End If
cliente_2_sub:
                Controle_Envia = 0
                ' The 2FTP subfolder copy needs both its own flag and a non-empty subfolder name.
                If OpenFuncao.Config_Caixa_Copia_Subdiretorio_2_FTP = True And OpenFuncao.Config_Caixa_Subdiretorio_FTP <> "" Then
Grava_MDB_2_sub:
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "2FTP" & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, Dir_Envia & ArquivoEnviado.Name, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o FTP " & Licenca_DiretorioSite & "/" & "2FTP" & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, 3, OpenFuncao.paf_nome)
                        End
                    End If

                    If valida_integridade_enviado Then
                        If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                            arquivo_tamanho = FileLen(Dir_Envia & ArquivoEnviado.Name)
                        End If

                        If OpenInternet.ValidaFileOK(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "2FTP" & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, ArquivoEnviado.Name, arquivo_tamanho, "") Then
                            GoTo cliente_3
                        Else
                            If Controle_Envia >= 3 Then
                                Controle_Envia = 0
                                GoTo cliente_3
                            Else
                                Controle_Envia = Controle_Envia + 1
                                GoTo Grava_MDB_2_sub
                            End If
                        End If
                    Else
                        GoTo cliente_3
                    End If
                End If
cliente_3:
                Controle_Envia = 0
                ' The third copy goes under Licenca_DiretorioSite/3FTP when
                ' Config_Caixa_Copia_3_FTP is set.
                If OpenFuncao.Config_Caixa_Copia_3_FTP = True Then
Grava_MDB_3:
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "3FTP", Dir_Envia & ArquivoEnviado.Name, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o FTP " & Licenca_DiretorioSite & "/" & "3FTP", 3, OpenFuncao.paf_nome)
                        End
                    End If

                    If valida_integridade_enviado Then
                        If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                            arquivo_tamanho = FileLen(Dir_Envia & ArquivoEnviado.Name)
                        End If

                        If OpenInternet.ValidaFileOK(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "3FTP", ArquivoEnviado.Name, arquivo_tamanho, "") Then
                            GoTo cliente_3_sub
                        Else
                            If Controle_Envia >= 3 Then
                                Controle_Envia = 0
                                GoTo cliente_3_sub
                            Else
                                Controle_Envia = Controle_Envia + 1
                                GoTo Grava_MDB_3
                            End If
                        End If
                    Else
                        GoTo cliente_3_sub
                    End If

                End If
cliente_3_sub:
                Controle_Envia = 0
                ' The 3FTP subfolder copy has the same two conditions as the 2FTP one.
                If OpenFuncao.Config_Caixa_Copia_Subdiretorio_3_FTP = True And OpenFuncao.Config_Caixa_Subdiretorio_FTP <> "" Then
Grava_MDB_3_sub:
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "3FTP" & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, Dir_Envia & ArquivoEnviado.Name, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o FTP " & Licenca_DiretorioSite & "/" & "3FTP" & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, 3, OpenFuncao.paf_nome)
                        End
                    End If

                    If valida_integridade_enviado Then
                        If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                            arquivo_tamanho = FileLen(Dir_Envia & ArquivoEnviado.Name)
                        End If

                        If OpenInternet.ValidaFileOK(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "3FTP" & "/" & OpenFuncao.Config_Caixa_Subdiretorio_FTP, ArquivoEnviado.Name, arquivo_tamanho, "") Then
                            GoTo next_envia
                        Else
                            If Controle_Envia >= 3 Then
                                Controle_Envia = 0
                                GoTo next_envia
                            Else
                                Controle_Envia = Controle_Envia + 1
                                GoTo Grava_MDB_3_sub
                            End If
                        End If
                    Else
                        GoTo next_envia
                    End If
                End If
next_envia:
                ' Move to Enviados. Any earlier file of the same name there is deleted first
                ' because File.Copy does not overwrite. The pending copy is then removed, so it is
                ' not uploaded again on the next run.
                If System.IO.File.Exists(Dir_Envia & ArquivoEnviado.Name) Then
                    If System.IO.File.Exists(Dir_Enviado & ArquivoEnviado.Name) Then
                        'apaga o que foi gravado
                        System.IO.File.Delete(Dir_Enviado & ArquivoEnviado.Name)
                    End If
                    System.IO.File.Copy(Dir_Envia & ArquivoEnviado.Name, Dir_Enviado & ArquivoEnviado.Name)
                    System.IO.File.Delete(Dir_Envia & ArquivoEnviado.Name)
                End If

                i = i + 1

                ' Percent done; with 3 zips the bar reads about 33, 67 and 100 after each one.
                pbar.Position = (i / Qnt_Arquivo) * 100


                Try
                    ' DoEvents keeps the form responsive during long FTP transfers, and any error
                    ' from it is ignored.
                    Windows.Forms.Application.DoEvents()
                Catch ex As Exception

                End Try
            Next
            ' The XML marker is removed after the upload loop has finished.
            If System.IO.File.Exists(ArquivoXML) Then
                System.IO.File.Delete(ArquivoXML)
            End If
            Exit Sub
        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        Finally
            End
        End Try
    End Sub

    ''' <summary>
    ''' Manual test button: uploads one fixed pending zip to a fixed remote folder and, if
    ''' configured, to the 2FTP and 3FTP folders. A failed copy upload ends the process, while a
    ''' failed first upload only shows a message.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Dim Arquivo As String
            Dim Dir_aspp As String = "96700001"
            Arquivo = "C:\Ms\MisterChefNet\Dados\Fechamentos\Pendentes\LJ01CX01DT1209No0002.zip"

            If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Dir_aspp, Arquivo, False) = False Then
                MsgBox("Erro ao enviar")
                Exit Sub
            Else
                If OpenFuncao.Config_Caixa_Copia_2_FTP = True Then
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "2FTP", Arquivo, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o 2º FTP !", 3, OpenFuncao.paf_nome)
                        End
                    End If
                End If

                If OpenFuncao.Config_Caixa_Copia_3_FTP = True Then
                    If OpenInternet.UploadArquivoFTP(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, Licenca_DiretorioSite & "/" & "3FTP", Arquivo, False) = False Then
                        OpenFuncao.MontaMsgBox("Erro ao enviar arquivo para o 3º FTP !", 3, OpenFuncao.paf_nome)
                        End
                    End If
                End If

                MsgBox("Enviado !!!")
                Exit Sub
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Manual download test: SiteDownloadGenerico is called repeatedly for as long as it returns
    ''' True, pulling *.zip files from a fixed /database folder into C:\. Only a False return or an
    ''' exception leaves the loop.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try

            While (OpenInternet.SiteDownloadGenerico(OpenFuncao.ConfigEnderecoFTP, OpenFuncao.ConfigUsuarioFTP, OpenFuncao.ConfigPaswordFTP, "/database/" & "96700001", "C:\", "*.zip", False, True, True) = True)

            End While
            MsgBox("Recebido !!!")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs both XML routines on demand. Since the weekly routine ends with End, pressing this
    ''' button closes the program when it finishes.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnXML.Click
        Try

            Call CaixaTextoDayXML()
            Call CaixaTextoWeeklyXML()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds one column named Coluna to Table, with its type chosen by the Tipo code in the Select
    ''' Case; this form only uses 1 (Decimal), 2 (String), 4 (Int16) and 6 (Double). A duplicate
    ''' column name makes Columns.Add throw, which is reported and gives False.
    ''' </summary>
    Private Function ColunaDataSetADD(ByVal Coluna As String, ByVal Tipo As Integer, ByVal Table As DataTable) As Boolean
        ColunaDataSetADD = False

        OpenFuncao.RotinaErro = "ColunaDataSetAdd"

        Try
            Dim theColumn As New DataColumn
            theColumn.ColumnName = Coluna

            Select Case Tipo
                Case 1

                    theColumn.DataType = System.Type.GetType("System.Decimal")

                Case 2

                    theColumn.DataType = System.Type.GetType("System.String")

                Case 3

                    theColumn.DataType = System.Type.GetType("system.Boolean")

                Case 4

                    theColumn.DataType = System.Type.GetType("System.Int16")

                Case 5

                    theColumn.DataType = System.Type.GetType("System.DateTime")

                Case 6

                    theColumn.DataType = System.Type.GetType("System.Double")

            End Select

            Table.Columns.Add(theColumn)
            ColunaDataSetADD = True

        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Appends one daily SalesDetail row to ds.Tables(0), which must be the table CaixaTextoDayXML
    ''' built with these column names. Most values are copied through unchanged; SalesTaxAmount
    ''' arrives as a percentage and is turned into an amount.
    ''' </summary>
    Private Function ColunaValorADD(ByVal StoreNumber As Integer, ByVal UserName As String, ByVal Password As String, ByVal ReportingDate As String, ByVal NoOfSales As Integer, _
                                    ByVal TotalSales As Double, ByVal SalesTaxAmount As Decimal, ByVal GCIssuence As Decimal, ByVal HouseChargeAmount As Decimal, _
                                    ByVal UnpaidAmount As Decimal, ByVal CashTotalAmount As Decimal, ByVal CheckTotalAmount As Decimal, ByVal CCTotalAmount As Decimal, _
                                    ByVal GCTotalAmount As Decimal, ByVal DCTotalAmount As Decimal, ByVal RefundedAdjustmentAmount As Decimal, ByVal CCVisaAmount As Decimal, _
                                    ByVal CCMasterAmount As Decimal, ByVal CCAMEXAmount As Decimal, ByVal CCDiscoverAmount As Decimal, ByVal CCSoloMaestroAmount As Decimal, _
                                    ByVal NoOfVoids As Integer, ByVal VoidedAmount As Decimal, ByVal AverageTicketAmount As Decimal) As Boolean
        ColunaValorADD = False

        OpenFuncao.RotinaErro = "ColunaValorADD"

        Try
            Dim rowARQUIVO As DataRow = ds.Tables(0).NewRow
            ' StoreNumber is an Int16 column, so a store number above 32767 throws here. The row
            ' is then not added and the function returns False.
            rowARQUIVO("StoreNumber") = StoreNumber
            rowARQUIVO("UserName") = UserName
            rowARQUIVO("Password") = Password
            rowARQUIVO("ReportingDate") = ReportingDate
            rowARQUIVO("NoOfSales") = NoOfSales
            rowARQUIVO("TotalSales") = TotalSales
            ' Tax is a percentage of sales: TotalSales 1500 with SalesTaxAmount 8 stores 1500 *
            ' 0.08 = 120.
            rowARQUIVO("SalesTaxAmount") = TotalSales * (SalesTaxAmount / 100)
            rowARQUIVO("GCIssuence") = GCIssuence
            rowARQUIVO("HouseChargeAmount") = HouseChargeAmount
            rowARQUIVO("UnpaidAmount") = UnpaidAmount
            rowARQUIVO("CashTotalAmount") = CashTotalAmount
            rowARQUIVO("CheckTotalAmount") = CheckTotalAmount
            rowARQUIVO("CCTotalAmount") = CCTotalAmount
            rowARQUIVO("GCTotalAmount") = GCTotalAmount
            rowARQUIVO("DCTotalAmount") = DCTotalAmount
            rowARQUIVO("RefundedAdjustmentAmount") = RefundedAdjustmentAmount
            rowARQUIVO("CCVisaAmount") = CCVisaAmount
            rowARQUIVO("CCMasterAmount") = CCMasterAmount
            rowARQUIVO("CCAMEXAmount") = CCAMEXAmount
            rowARQUIVO("CCDiscoverAmount") = CCDiscoverAmount
            rowARQUIVO("CCSoloMaestroAmount") = CCSoloMaestroAmount
            rowARQUIVO("NoOfVoids") = NoOfVoids
            rowARQUIVO("VoidedAmount") = VoidedAmount
            rowARQUIVO("AverageTicketAmount") = AverageTicketAmount

            ds.Tables(0).Rows.Add(rowARQUIVO)

            ColunaValorADD = True

        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds and sends one Daily XML file for each day not yet sent, from the day after the last
    ''' recorded daily send up to yesterday. For each day it counts coupons, sums sales, writes a
    ''' one-row DataSet to XML, posts the text through CaixaEnviaDayXML, records the day in [Caixa
    ''' XML Enviado] and archives the file. Returns True when caught up; a failed step returns False
    ''' and leaves the remaining days for the next run.
    ''' </summary>
    Private Function CaixaTextoDayXML() As Boolean
        CaixaTextoDayXML = False
        Try

            Dim Comando As String

            ' The DataSet and its table are created only when VerificaDiretorioXML succeeds;
            ' otherwise the function returns False without creating them.
            If OpenFuncao.VerificaDiretorioXML() Then
                ds = New DataSet("Sales")
                dt = New DataTable("SalesDetail")

            Else
                CaixaTextoDayXML = False
                Exit Function
            End If
            Dim dtEDCSale_Start As String

            ' Reads the last daily date already sent for this store, from rows with Weekly = 0.
            If OpenFuncao.ProcuraCampoBD1("Data", OpenFuncao.ConexaoDados, "SELECT MAX([Data]) 'Data' FROM [Caixa XML Enviado] WHERE Loja = " & OpenFuncao.ConfigLoja & " AND [Weekly] = 0", False) = False Then
                CaixaTextoDayXML = False
                Exit Function
            End If

            ' Start date: if nothing has been sent yet, only yesterday is sent. If the last date
            ' is not yesterday, sending resumes the day after it; for example, last sent on day 7
            ' with today the 10th starts on day 8. If the last date is yesterday, nothing is due
            ' and True is returned.
            If OpenFuncao.Retorno1 = "" Then
                dtEDCSale_Start = DateAdd(DateInterval.Day, -1, CDate(Now.ToShortDateString))
            ElseIf CDate(OpenFuncao.Retorno1) <> DateAdd(DateInterval.Day, -1, CDate(Now.ToShortDateString)) Then
                dtEDCSale_Start = CDate(OpenFuncao.Retorno1).AddDays(1)
            Else
                CaixaTextoDayXML = True
                Exit Function
            End If

            Dim Contador As Integer
            Contador = 0
            Dim Qnt_Dias As Integer
            Dim dtEDCSale_End As String

            ' Number of days still to send, used only for the progress bar; a start on day 8 with
            ' today the 10th gives 2.
            Qnt_Dias = DateDiff(DateInterval.Day, CDate(dtEDCSale_Start), CDate(Now.ToShortDateString))

            'Insere as colunas para o dataset
            ColunaDataSetADD("StoreNumber", 4, dt)
            ' Column order here sets the element order in the written XML, and the names must
            ' match those used in ColunaValorADD.
            ColunaDataSetADD("UserName", 2, dt)
            ColunaDataSetADD("Password", 2, dt)
            ColunaDataSetADD("ReportingDate", 2, dt)
            ColunaDataSetADD("NoOfSales", 4, dt)
            ColunaDataSetADD("TotalSales", 6, dt)
            ColunaDataSetADD("SalesTaxAmount", 1, dt)
            ColunaDataSetADD("GCIssuence", 1, dt)
            ColunaDataSetADD("HouseChargeAmount", 1, dt)
            ColunaDataSetADD("UnpaidAmount", 1, dt)
            ColunaDataSetADD("CashTotalAmount", 1, dt)
            ColunaDataSetADD("CheckTotalAmount", 1, dt)
            ColunaDataSetADD("CCTotalAmount", 1, dt)
            ColunaDataSetADD("GCTotalAmount", 1, dt)
            ColunaDataSetADD("DCTotalAmount", 1, dt)
            ColunaDataSetADD("RefundedAdjustmentAmount", 1, dt)
            ColunaDataSetADD("CCVisaAmount", 1, dt)
            ColunaDataSetADD("CCMasterAmount", 1, dt)
            ColunaDataSetADD("CCAMEXAmount", 1, dt)
            ColunaDataSetADD("CCDiscoverAmount", 1, dt)
            ColunaDataSetADD("CCSoloMaestroAmount", 1, dt)
            ColunaDataSetADD("NoOfVoids", 4, dt)
            ColunaDataSetADD("VoidedAmount", 1, dt)
            ColunaDataSetADD("AverageTicketAmount", 1, dt)

            ' Marks that ds now holds this daily table, so the weekly routine knows to remove it.
            dtDelete = True
            ds.Tables.Add(dt)

            Dim arquivo As String
            Dim UserName, Password As String
            ' Credentials for the XML rows come from the Envio XML section of the main INI, with
            ' fixed defaults when they are missing.
            UserName = OpenFuncao.LeDadoArquivoIni("Envio XML", "UserName", "Store0000", "C:\Ms\Misterchefnet\Misterchefnet.ini")
            Password = OpenFuncao.LeDadoArquivoIni("Envio XML", "Password", "<password>", "C:\Ms\Misterchefnet\Misterchefnet.ini")

            ' One pass per day. The loop stops once the start date reaches today, so today itself
            ' is never sent.
            While CDate(dtEDCSale_Start) < CDate(Now.ToShortDateString)

                Try
                    ' The table holds only the current day's row, so each file gets one
                    ' SalesDetail row.
                    dt.Clear()
                Catch ex As Exception

                End Try

                Try
                    ' File name is LJ + store as 4 digits + DT + day, month and year + Daily.xml;
                    ' for example, store 12 on day 8 of month 3 gives LJ0012DT0803, followed by
                    ' the year and Daily.xml.
                    arquivo = "C:\Ms\MisterChefNet\Dados\XML\"
                    arquivo = arquivo & "LJ" & CDbl(OpenFuncao.ConfigLoja).ToString("0000")
                    arquivo = arquivo & "DT" & CDate(dtEDCSale_Start).Day.ToString("00")
                    arquivo = arquivo & CDate(dtEDCSale_Start).Month.ToString("00")
                    arquivo = arquivo & CDate(dtEDCSale_Start).Year
                    arquivo = arquivo & "Daily.xml"

                Catch ex As Exception

                End Try

                ' An old file of the same name is removed so that WriteXml produces a fresh one.
                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.Delete(arquivo)
                End If

                Dim Loja As Integer
                ' StoreNumber in the XML comes from the Dados do Cliente INI entry (default 1),
                ' while the queries filter on OpenFuncao.ConfigLoja.
                Loja = OpenFuncao.LeDadoArquivoIni("Dados do Cliente", "Loja", 1, "C:\Ms\Misterchefnet\Misterchefnet.ini")
                ' dtEDCSale_End here is the AjustaData form of the day, used as ReportingDate.
                dtEDCSale_End = AjustaData(dtEDCSale_Start)

                ' The sales count is the number of distinct coupon numbers for that day and store,
                ' counting only rows with Composição = 0.
                Comando = "SELECT "
                Comando += vbTab & "COUNT(DISTINCT([Nº Cupom])) 'NoOfSales' "
                Comando += "FROM "
                Comando += vbTab & "[Produto] "
                Comando += "WHERE "
                Comando += vbTab & "[Data Caixa] = " & OpenFuncao.crtData(dtEDCSale_Start) & " AND [Loja] = " & OpenFuncao.ConfigLoja & " AND [Composição] = 0"

                If OpenFuncao.ProcuraCampoBD1("NoOfSales", OpenFuncao.ConexaoDados, Comando, OpenFuncao.TemWEB) = False Then
                    MsgBox("Erro ao calcular NoOfSales !", MsgBoxStyle.Critical, OpenFuncao.paf_nome)
                    Exit Function
                End If

                Dim NoOfSales As Integer
                ' An empty Retorno1 is taken as no sales.
                If OpenFuncao.Retorno1 = "" Then
                    NoOfSales = 0
                Else
                    NoOfSales = CInt(OpenFuncao.Retorno1)
                End If

                ' Total sales is the sum of quantity times price for the day's rows with
                ' Composição = 0, minus that day's discounts for the store. ISNULL turns a missing
                ' sum into 0, and grouping by store and date yields at most one row.
                Comando = "SELECT "
                Comando += vbTab & "ISNULL(SUM(R.Quantidade * R.[Preço]), 0) -  ISNULL((SELECT SUM([Valor Desconto]) FROM [Descontos] WHERE [Data Caixa] = R.[Data Caixa] AND [Loja] = R.[Loja]), 0) 'TotalSales' "
                Comando += "FROM "
                Comando += vbTab & "[Produto] R "
                Comando += "WHERE "
                Comando += vbTab & "R.[Data Caixa] = " & OpenFuncao.crtData(dtEDCSale_Start) & " AND R.[Loja] = " & OpenFuncao.ConfigLoja & " AND R.[Composição] = 0 "
                Comando += "GROUP BY "
                Comando += vbTab & "R.[Loja], "
                Comando += vbTab & "R.[Data Caixa]"

                If OpenFuncao.ProcuraCampoBD1("TotalSales", OpenFuncao.ConexaoDados, Comando, OpenFuncao.TemWEB) = False Then
                    MsgBox("Erro ao calcular TotalSales !", MsgBoxStyle.Critical, OpenFuncao.paf_nome)
                    Exit Function
                End If

                Dim TotalSales As Double
                If OpenFuncao.Retorno1 = "" Then
                    TotalSales = 0
                Else
                    TotalSales = CDbl(OpenFuncao.Retorno1)
                End If

                Dim SalesTaxAmount As Decimal
                ' TaxAmount in the INI is a rate in percent, not an amount; ColunaValorADD
                ' converts it.
                SalesTaxAmount = OpenFuncao.LeDadoArquivoIni("Envio XML", "TaxAmount", 0, "C:\Ms\Misterchefnet\Misterchefnet.ini")
                ' The remaining payment and void fields are not taken from the database and are
                ' sent as zero.
                Dim GCIssuence As Decimal
                GCIssuence = Decimal.Zero
                Dim HouseChargeAmount As Decimal
                HouseChargeAmount = Decimal.Zero
                Dim UnpaidAmount As Decimal
                UnpaidAmount = Decimal.Zero
                Dim CashTotalAmount As Decimal
                CashTotalAmount = Decimal.Zero
                Dim CheckTotalAmount As Decimal
                CheckTotalAmount = Decimal.Zero
                Dim CCTotalAmount As Decimal
                CCTotalAmount = Decimal.Zero
                Dim GCTotalAmount As Decimal
                GCTotalAmount = Decimal.Zero
                Dim DCTotalAmount As Decimal
                DCTotalAmount = Decimal.Zero
                Dim RefundedAdjustmentAmount As Decimal
                RefundedAdjustmentAmount = Decimal.Zero
                Dim CCVisaAmount As Decimal
                CCVisaAmount = Decimal.Zero
                Dim CCMasterAmount As Decimal
                CCMasterAmount = Decimal.Zero
                Dim CCAMEXAmount As Decimal
                CCAMEXAmount = Decimal.Zero
                Dim CCDiscoverAmount As Decimal
                CCDiscoverAmount = Decimal.Zero
                Dim CCSoloMaestroAmount As Decimal
                CCSoloMaestroAmount = Decimal.Zero
                Dim NoOfVoids As Integer
                NoOfVoids = 0
                Dim VoidedAmount As Decimal
                VoidedAmount = Decimal.Zero

                Dim AverageTicketAmount As Decimal
                ' The average ticket is total over count, for example 1500 / 60 = 25. If either
                ' value is zero, 0 is sent and no division by zero occurs.
                If TotalSales <> 0 And NoOfSales <> 0 Then
                    AverageTicketAmount = CDec(TotalSales / NoOfSales)
                Else
                    AverageTicketAmount = Decimal.Zero
                End If

                ' On success the whole DataSet is written to the file: a Sales root holding one
                ' SalesDetail row.
                If ColunaValorADD(Loja, UserName, Password, dtEDCSale_End, NoOfSales, TotalSales, SalesTaxAmount, GCIssuence, HouseChargeAmount, UnpaidAmount, CashTotalAmount, CheckTotalAmount, CCTotalAmount, GCTotalAmount, DCTotalAmount, RefundedAdjustmentAmount, CCVisaAmount, CCMasterAmount, CCAMEXAmount, CCDiscoverAmount, CCSoloMaestroAmount, NoOfVoids, VoidedAmount, AverageTicketAmount) Then
                    ds.WriteXml(arquivo)
                Else
                    CaixaTextoDayXML = False
                    Exit Function
                End If

                If System.IO.File.Exists(arquivo) = False Then
                    OpenFuncao.MontaMsgBox("Arquivo " & arquivo & " não encontrado !", 2, OpenFuncao.paf_nome)
                    Exit Function
                End If
                'gravar direto no banco
                If OpenInternet.CaixaEnviaDayXML(OpenFuncao.Config_MultiLojas_Grupo_Franquia, OpenFuncao.LeArquivoTexto(arquivo, False)) = False Then
                    CaixaTextoDayXML = False
                    Exit Function
                End If

                ' Recording the day is what moves the resume point, because the next run reads
                ' MAX([Data]) of these rows. If the post succeeded but this insert fails, the same
                ' day will be posted again later.
                If OpenFuncao.CaixaXMLEnviadoInsert(OpenFuncao.ConexaoDados, dtEDCSale_Start, False, OpenFuncao.ConfigLoja) Then

                    dtEDCSale_Start = CDate(dtEDCSale_Start).AddDays(1)

                Else
                    CaixaTextoDayXML = False
                    Exit Function
                End If
next_arquivo:
                ' The archive name is Mid(arquivo, 30, 26). The folder prefix is 30 characters
                ' long, so character 30 is its last backslash, and 26 covers that backslash plus
                ' the 25-character Daily name.
                If System.IO.File.Exists("C:\Ms\MisterChefNet\Dados\XML\Enviados\" & Mid(arquivo, 30, 26)) Then
                    System.IO.File.Delete("C:\Ms\MisterChefNet\Dados\XML\Enviados\" & Mid(arquivo, 30, 26))
                End If

                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.Copy(arquivo, "C:\Ms\MisterChefNet\Dados\XML\Enviados\" & Mid(arquivo, 30, 26)) '30 na estava correta
                End If

                Contador = Contador + 1

                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.Delete(arquivo)
                End If
                Try
                    ' Progress over Qnt_Dias. The Try keeps a bad value, such as one from a zero
                    ' day count, from breaking the loop.
                    pbar.Position = (Contador / Qnt_Dias) * 100
                Catch ex As Exception

                End Try
                Try
                    Windows.Forms.Application.DoEvents()
                Catch ex As Exception

                End Try
            End While
            CaixaTextoDayXML = True

        Catch ex As Exception
            ' Errors here are shown but not logged, and the function returns False.
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds and sends one Weekly XML file for each whole week not yet sent. Each file holds a
    ''' ReportSummary row with the week's total, plus seven SalesDetail rows, one per day, built the
    ''' same way as the daily rows. It depends on ds from CaixaTextoDayXML, and its Finally block
    ''' ends the process on every exit path, success or failure.
    ''' </summary>
    Private Function CaixaTextoWeeklyXML() As Boolean
        CaixaTextoWeeklyXML = False
        Try

            Dim Comando As String

            If Not OpenFuncao.VerificaDiretorioXML() Then
                CaixaTextoWeeklyXML = False
                Exit Function
            End If

            ' Drops the daily SalesDetail table so that ReportSummary and the weekly SalesDetail
            ' become Tables(0) and Tables(1), the indexes that ColunaValorADD1 and ColunaValorADD2
            ' write to.
            If dtDelete = True Then
                pbar.Position = 0
                ds.Tables.RemoveAt(0)
            End If

            dt2 = New DataTable("SalesDetail")
            dt1 = New DataTable("ReportSummary")

            Dim dtEDCSale_Start As String

            ' The Weekly INI value (default 0) is a day offset applied to the cut-off below. It is
            ' read as text and converted to a number with CDbl.
            dtEDCSale_Start = OpenFuncao.LeDadoArquivoIni("Envio XML", "Weekly", "0", "C:\Ms\Misterchefnet\Misterchefnet.ini")

            ' Cut-off date: on Sunday it is today. On other days it is today minus the weekday
            ' number (Monday 1 to Saturday 6) plus the offset. With offset 0 that is the most
            ' recent Sunday; on a Wednesday with offset 1 it is that week's Monday.
            Select Case Now.DayOfWeek
                Case DayOfWeek.Sunday
                    dtEDCSale_Start = Now
                Case DayOfWeek.Monday
                    dtEDCSale_Start = DateAdd(DateInterval.Day, CDbl(dtEDCSale_Start) - 1, Now)
                Case DayOfWeek.Tuesday
                    dtEDCSale_Start = DateAdd(DateInterval.Day, CDbl(dtEDCSale_Start) - 2, Now)
                Case DayOfWeek.Wednesday
                    dtEDCSale_Start = DateAdd(DateInterval.Day, CDbl(dtEDCSale_Start) - 3, Now)
                Case DayOfWeek.Thursday
                    dtEDCSale_Start = DateAdd(DateInterval.Day, CDbl(dtEDCSale_Start) - 4, Now)
                Case DayOfWeek.Friday
                    dtEDCSale_Start = DateAdd(DateInterval.Day, CDbl(dtEDCSale_Start) - 5, Now)
                Case DayOfWeek.Saturday
                    dtEDCSale_Start = DateAdd(DateInterval.Day, CDbl(dtEDCSale_Start) - 6, Now)
            End Select

            ' A cut-off later than today, as compared through AjustaData, is moved back a week; a
            ' positive offset on a Monday, for example, can push it into the future.
            If AjustaData(Now) < AjustaData(dtEDCSale_Start) Then
                dtEDCSale_Start = CDate(dtEDCSale_Start).AddDays(-7)
            End If

            ' Reads the last weekly date already recorded, from rows with Weekly = 1.
            If OpenFuncao.ProcuraCampoBD1("Data", OpenFuncao.ConexaoDados, "SELECT MAX([Data]) 'Data' FROM [Caixa XML Enviado] WHERE Loja = " & OpenFuncao.ConfigLoja & " AND [Weekly] = 1", False) = False Then
                CaixaTextoWeeklyXML = False
                Exit Function
            End If

            Dim dtEDCSale_End As String
            ' dtEDCSale_End is the day after the week to send. With no record yet it equals the
            ' cut-off, so one week, the seven days before the cut-off, is sent. Otherwise it is
            ' the last recorded date plus 7.
            If OpenFuncao.Retorno1 = "" Then
                dtEDCSale_End = dtEDCSale_Start
            Else
                dtEDCSale_End = CDate(OpenFuncao.Retorno1).AddDays(7)
            End If

            Dim Contador As Integer
            Contador = 0
            Dim Qnt_Semanas As Integer
            ' Week count for the progress bar: last recorded day 1 and cut-off day 22 give End on
            ' day 8, so (22 - 8) / 7 + 1 = 3.
            Qnt_Semanas = DateDiff(DateInterval.Day, CDate(dtEDCSale_End), CDate(dtEDCSale_Start)) / 7 + 1
            Dim UserName, Password As String
            UserName = OpenFuncao.LeDadoArquivoIni("Envio XML", "UserName", "Store0000", "C:\Ms\Misterchefnet\Misterchefnet.ini")
            Password = OpenFuncao.LeDadoArquivoIni("Envio XML", "Password", "<password>", "C:\Ms\Misterchefnet\Misterchefnet.ini")


            'Insere as colunas para o dataset
            ColunaDataSetADD("StoreNumber", 4, dt1)
            ' ReportSummary columns, filled once per week.
            ColunaDataSetADD("UserName", 2, dt1)
            ColunaDataSetADD("Password", 2, dt1)
            ColunaDataSetADD("FromDate", 2, dt1)
            ColunaDataSetADD("ToDate", 2, dt1)
            ColunaDataSetADD("GrandTotalAmount", 1, dt1)
            ColunaDataSetADD("NAFAmount", 1, dt1)
            ColunaDataSetADD("RoyaltyAmount", 1, dt1)

            'Insere as colunas para o dataset
            ColunaDataSetADD("ReportingDate", 2, dt2)
            ' Weekly SalesDetail columns: the daily set without store and credentials, with
            ' TotalSales as Decimal here instead of Double.
            ColunaDataSetADD("NoOfSales", 4, dt2)
            ColunaDataSetADD("TotalSales", 1, dt2)
            ColunaDataSetADD("SalesTaxAmount", 1, dt2)
            ColunaDataSetADD("GCIssuence", 1, dt2)
            ColunaDataSetADD("HouseChargeAmount", 1, dt2)
            ColunaDataSetADD("UnpaidAmount", 1, dt2)
            ColunaDataSetADD("CashTotalAmount", 1, dt2)
            ColunaDataSetADD("CheckTotalAmount", 1, dt2)
            ColunaDataSetADD("CCTotalAmount", 1, dt2)
            ColunaDataSetADD("GCTotalAmount", 1, dt2)
            ColunaDataSetADD("DCTotalAmount", 1, dt2)
            ColunaDataSetADD("RefundedAdjustmentAmount", 1, dt2)
            ColunaDataSetADD("CCVisaAmount", 1, dt2)
            ColunaDataSetADD("CCMasterAmount", 1, dt2)
            ColunaDataSetADD("CCAMEXAmount", 1, dt2)
            ColunaDataSetADD("CCDiscoverAmount", 1, dt2)
            ColunaDataSetADD("CCSoloMaestroAmount", 1, dt2)
            ColunaDataSetADD("NoOfVoids", 4, dt2)
            ColunaDataSetADD("VoidedAmount", 1, dt2)
            ColunaDataSetADD("AverageTicketAmount", 1, dt2)

            ' Added in this order so that ReportSummary is Tables(0) and SalesDetail is Tables(1).
            ds.Tables.Add(dt1)
            ds.Tables.Add(dt2)

            Dim dia_fim, dia_inicio As String
            ' The week runs from dia_inicio to dia_fim, the 7 days ending the day before
            ' dtEDCSale_End; for example, End on day 8 covers days 1 to 7.
            dia_inicio = CDate(dtEDCSale_End).AddDays(-7)
            dia_fim = CDate(dtEDCSale_End).AddDays(-1)

            ' Continues while the week's last day is before the cut-off. With End on day 8 and the
            ' cut-off on day 22, the weeks 1-7, 8-14 and 15-21 are sent, and the loop stops when
            ' End reaches day 29.
            While CDate(dia_fim) < CDate(dtEDCSale_Start)

                'Verificar 7 dias anteriores
                Try
                    dt1.Clear()
                Catch ex As Exception

                End Try

                Try
                    dt2.Clear()
                Catch ex As Exception

                End Try


                Dim arquivo As String
                Try
                    arquivo = "C:\Ms\MisterChefNet\Dados\XML\"
                    arquivo = arquivo & "LJ" & CDbl(OpenFuncao.ConfigLoja).ToString("0000")
                    ' The file is named after dtEDCSale_End, the day after the week, not after its
                    ' first day: LJ + 4-digit store + DT + day, month and year + Weekly.xml.
                    arquivo = arquivo & "DT" & CDate(dtEDCSale_End).Day.ToString("00")
                    arquivo = arquivo & CDate(dtEDCSale_End).Month.ToString("00")
                    arquivo = arquivo & CDate(dtEDCSale_End).Year
                    arquivo = arquivo & "Weekly.xml"

                Catch ex As Exception

                End Try

                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.Delete(arquivo)
                End If

                Dim Loja As Integer
                Loja = OpenFuncao.LeDadoArquivoIni("Dados do Cliente", "Loja", 1, "C:\Ms\Misterchefnet\Misterchefnet.ini")
                Dim FromDate, ToDate As String
                FromDate = AjustaData(dia_inicio)
                ToDate = AjustaData(dia_fim)

                Comando = "SELECT "
                ' Week total: quantity times price over the seven days with Composição = 0, minus
                ' all store discounts dated in the same range. It is grouped by store only, so
                ' there is at most one row.
                Comando += vbTab & "ISNULL(SUM(R.Quantidade * R.[Preço]), 0) -  ISNULL((SELECT SUM([Valor Desconto]) FROM [Descontos] WHERE [Data Caixa] >= " & OpenFuncao.crtData(dia_inicio) & " AND [Data Caixa] <= " & OpenFuncao.crtData(dia_fim) & " AND [Loja] = R.[Loja]), 0) 'GrandTotalAmount' "
                Comando += "FROM "
                Comando += vbTab & "[Produto] R "
                Comando += "WHERE "
                Comando += vbTab & "R.[Data Caixa] >= " & OpenFuncao.crtData(dia_inicio) & " AND R.[Data Caixa] <= " & OpenFuncao.crtData(dia_fim) & " AND R.[Loja] = " & OpenFuncao.ConfigLoja & " AND R.[Composição] = 0 "
                Comando += "GROUP BY "
                Comando += vbTab & "R.[Loja]"

                If OpenFuncao.ProcuraCampoBD1("GrandTotalAmount", OpenFuncao.ConexaoDados, Comando, OpenFuncao.TemWEB) = False Then
                    OpenFuncao.MontaMsgBox("Erro ao calcular NoOfSales !", 3, OpenFuncao.paf_nome)
                    Exit Function
                End If

                Dim GrandTotalAmount As Decimal
                If OpenFuncao.Retorno1 = "" Then
                    GrandTotalAmount = Decimal.Zero
                Else
                    GrandTotalAmount = CDec(OpenFuncao.Retorno1)
                End If

                ' NAF and royalty amounts are not computed and are sent as zero.
                Dim NAFAmount As Decimal
                NAFAmount = Decimal.Zero
                Dim RoyaltyAmount As Decimal
                RoyaltyAmount = Decimal.Zero

                Dim dia_atual As String
                ' The ReportSummary row is added first; on success, the inner loop walks each day
                ' starting from dia_inicio.
                If (ColunaValorADD1(Loja, UserName, Password, FromDate, ToDate, GrandTotalAmount, NAFAmount, RoyaltyAmount) = True) Then
                    dia_atual = dia_inicio
                Else
                    CaixaTextoWeeklyXML = False
                    Exit Function
                End If

                Dim ReportingDate As String

                ' The inner loop adds one SalesDetail row per day from dia_inicio through dia_fim,
                ' seven rows for a full week, using the same count, total, tax and average rules
                ' as the daily file.
                While CDate(dia_atual) <= CDate(dia_fim)

                    ReportingDate = AjustaData(dia_atual)

                    Comando = "SELECT "
                    Comando += vbTab & "COUNT(DISTINCT([Nº Cupom])) 'NoOfSales' "
                    Comando += "FROM "
                    Comando += vbTab & "[Produto] "
                    Comando += "WHERE "
                    Comando += vbTab & "[Data Caixa] = " & OpenFuncao.crtData(dia_atual) & " AND [Loja] = " & OpenFuncao.ConfigLoja & " AND [Composição] = 0"

                    If OpenFuncao.ProcuraCampoBD1("NoOfSales", OpenFuncao.ConexaoDados, Comando, OpenFuncao.TemWEB) = False Then
                        MsgBox("Erro ao calcular NoOfSales !", MsgBoxStyle.Critical, OpenFuncao.paf_nome)
                        Exit Function
                    End If

                    Dim NoOfSales As Integer
                    If OpenFuncao.Retorno1 = "" Then
                        NoOfSales = 0
                    Else
                        NoOfSales = CInt(OpenFuncao.Retorno1)
                    End If

                    Comando = "SELECT "
                    Comando += vbTab & "ISNULL(SUM(R.Quantidade * R.[Preço]), 0) -  ISNULL((SELECT SUM([Valor Desconto]) FROM [Descontos] WHERE [Data Caixa] = R.[Data Caixa] AND [Loja] = R.[Loja]), 0) 'TotalSales' "
                    Comando += "FROM "
                    Comando += vbTab & "[Produto] R "
                    Comando += "WHERE "
                    Comando += vbTab & "R.[Data Caixa] = " & OpenFuncao.crtData(dia_atual) & " AND R.[Loja] = " & OpenFuncao.ConfigLoja & " AND R.[Composição] = 0 "
                    Comando += "GROUP BY "
                    Comando += vbTab & "R.[Loja], "
                    Comando += vbTab & "R.[Data Caixa]"

                    If OpenFuncao.ProcuraCampoBD1("TotalSales", OpenFuncao.ConexaoDados, Comando, OpenFuncao.TemWEB) = False Then
                        MsgBox("Erro ao calcular TotalSales !", MsgBoxStyle.Critical, OpenFuncao.paf_nome)
                        Exit Function
                    End If

                    Dim TotalSales As Decimal
                    If OpenFuncao.Retorno1 = "" Then
                        TotalSales = Decimal.Zero
                    Else
                        TotalSales = CDec(OpenFuncao.Retorno1)
                    End If

                    Dim SalesTaxAmount As Decimal
                    SalesTaxAmount = OpenFuncao.LeDadoArquivoIni("Envio XML", "TaxAmount", 0, "C:\Ms\Misterchefnet\Misterchefnet.ini")
                    Dim GCIssuence As Decimal
                    GCIssuence = Decimal.Zero
                    Dim HouseChargeAmount As Decimal
                    HouseChargeAmount = Decimal.Zero
                    Dim UnpaidAmount As Decimal
                    UnpaidAmount = Decimal.Zero
                    Dim CashTotalAmount As Decimal
                    CashTotalAmount = Decimal.Zero
                    Dim CheckTotalAmount As Decimal
                    CheckTotalAmount = Decimal.Zero
                    Dim CCTotalAmount As Decimal
                    CCTotalAmount = Decimal.Zero
                    Dim GCTotalAmount As Decimal
                    GCTotalAmount = Decimal.Zero
                    Dim DCTotalAmount As Decimal
                    DCTotalAmount = Decimal.Zero
                    Dim RefundedAdjustmentAmount As Decimal
                    RefundedAdjustmentAmount = Decimal.Zero
                    Dim CCVisaAmount As Decimal
                    CCVisaAmount = Decimal.Zero
                    Dim CCMasterAmount As Decimal
                    CCMasterAmount = Decimal.Zero
                    Dim CCAMEXAmount As Decimal
                    CCAMEXAmount = Decimal.Zero
                    Dim CCDiscoverAmount As Decimal
                    CCDiscoverAmount = Decimal.Zero
                    Dim CCSoloMaestroAmount As Decimal
                    CCSoloMaestroAmount = Decimal.Zero
                    Dim NoOfVoids As Integer
                    NoOfVoids = 0
                    Dim VoidedAmount As Decimal
                    VoidedAmount = Decimal.Zero

                    Dim AverageTicketAmount As Decimal

                    ' Same guard as in the daily file; here TotalSales is Decimal, so the division
                    ' stays in Decimal.
                    If TotalSales <> 0 And NoOfSales <> 0 Then
                        AverageTicketAmount = TotalSales / NoOfSales
                    Else
                        AverageTicketAmount = Decimal.Zero
                    End If

                    If ColunaValorADD2(ReportingDate, NoOfSales, TotalSales, SalesTaxAmount, GCIssuence, HouseChargeAmount, UnpaidAmount, CashTotalAmount, CheckTotalAmount, CCTotalAmount, GCTotalAmount, DCTotalAmount, RefundedAdjustmentAmount, CCVisaAmount, CCMasterAmount, CCAMEXAmount, CCDiscoverAmount, CCSoloMaestroAmount, NoOfVoids, VoidedAmount, AverageTicketAmount) = True Then
                        dia_atual = CDate(dia_atual).AddDays(1)
                    Else
                        CaixaTextoWeeklyXML = False
                        Exit Function
                    End If
                    ' Contador counts days across all weeks, not weeks.
                    Contador = Contador + 1

                    Try
                        ' Each day adds 100 / 7 / Qnt_Semanas percent; with 3 weeks, the first
                        ' week's 7 days bring the bar to about 33.
                        pbar.Position = (Contador / 7 * 100) / Qnt_Semanas
                    Catch ex As Exception

                    End Try
                    Try
                        Windows.Forms.Application.DoEvents()
                    Catch ex As Exception

                    End Try
                End While

                ' Because of the earlier delete, a fresh file is normally written here, holding
                ' both tables under the Sales root.
                If Not System.IO.File.Exists(arquivo) Then
                    ds.WriteXml(arquivo)
                End If

                If System.IO.File.Exists(arquivo) = False Then
                    OpenFuncao.MontaMsgBox("Arquivo " & arquivo & " não encontrado !", 2, OpenFuncao.paf_nome)
                    Exit Function
                End If

                ' Posted as text with the franchise group setting. A failure returns before the
                ' week is recorded, so the week is resent on the next run.
                If OpenInternet.CaixaEnviaWeeklyXML(OpenFuncao.Config_MultiLojas_Grupo_Franquia, OpenFuncao.LeArquivoTexto(arquivo, False)) = False Then
                    CaixaTextoWeeklyXML = False
                    Exit Function
                End If

                ' Records dtEDCSale_End, the day after the week, so the next run computes End as
                ' this date plus 7, which is the following week. The loop then steps to the next
                ' week.
                If OpenFuncao.CaixaXMLEnviadoInsert(OpenFuncao.ConexaoDados, dtEDCSale_End, True, OpenFuncao.ConfigLoja) Then
                    dtEDCSale_End = CDate(dtEDCSale_End).AddDays(7)
                Else
                    CaixaTextoWeeklyXML = False
                    Exit Function
                End If
next_arquivo:
                Try
                    ' The next week's bounds follow the advanced dtEDCSale_End.
                    dia_inicio = CDate(dtEDCSale_End).AddDays(-7)
                Catch ex As Exception

                End Try
                Try
                    dia_fim = CDate(dtEDCSale_End).AddDays(-1)
                Catch ex As Exception

                End Try

                ' Mid(arquivo, 30, 27) takes the prefix's last backslash plus the 26-character
                ' Weekly name for the archive copy.
                If System.IO.File.Exists("C:\Ms\MisterChefNet\Dados\XML\Enviados\" & Mid(arquivo, 30, 27)) Then
                    System.IO.File.Delete("C:\Ms\MisterChefNet\Dados\XML\Enviados\" & Mid(arquivo, 30, 27))
                End If
                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.Copy(arquivo, "C:\Ms\MisterChefNet\Dados\XML\Enviados\" & Mid(arquivo, 30, 27)) '30 na estava correta
                End If


                If System.IO.File.Exists(arquivo) Then
                    System.IO.File.Delete(arquivo)
                End If

                Try
                    Windows.Forms.Application.DoEvents()
                Catch ex As Exception

                End Try
            End While
            ' Reached only when every week has been sent: the XML marker is removed so the next
            ' start uses the FTP zip mode. Early returns and exceptions leave it in place.
            If System.IO.File.Exists(ArquivoXML) Then
                System.IO.File.Delete(ArquivoXML)
            End If
            CaixaTextoWeeklyXML = True
        Catch ex As Exception
            ' Errors are only shown; the Finally End that follows still stops the process.
            MsgBox(ex.Message)
        Finally
            End
        End Try

    End Function
    ''' <summary>
    ''' Appends the weekly ReportSummary row to ds.Tables(0), which must be dt1 at this point.
    ''' FromDate and ToDate are the AjustaData forms of the week's first and last days.
    ''' </summary>
    Private Function ColunaValorADD1(ByVal StoreNumber As Integer, ByVal UserName As String, ByVal Password As String, ByVal FromDate As String, ByVal ToDate As String, _
                                     ByVal GrandTotalAmount As Decimal, ByVal NAFAmount As Decimal, ByVal RoyaltyAmount As Decimal) As Boolean

        ColunaValorADD1 = False

        OpenFuncao.RotinaErro = "ColunaValorADD1"

        Try
            Dim rowARQUIVO As DataRow = ds.Tables(0).NewRow
            rowARQUIVO("StoreNumber") = StoreNumber
            rowARQUIVO("UserName") = UserName
            rowARQUIVO("Password") = Password
            rowARQUIVO("FromDate") = FromDate
            rowARQUIVO("ToDate") = ToDate
            rowARQUIVO("GrandTotalAmount") = GrandTotalAmount
            rowARQUIVO("NAFAmount") = NAFAmount
            rowARQUIVO("RoyaltyAmount") = RoyaltyAmount

            ds.Tables(0).Rows.Add(rowARQUIVO)

            ColunaValorADD1 = True
        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Appends one day's row to ds.Tables(1), the weekly SalesDetail table. As in ColunaValorADD,
    ''' SalesTaxAmount comes in as a percent and is stored as TotalSales times that rate over 100;
    ''' for example, 800 at 5 gives 40.
    ''' </summary>
    Private Function ColunaValorADD2(ByVal ReportingDate As String, ByVal NoOfSales As Integer, ByVal TotalSales As Decimal, ByVal SalesTaxAmount As Decimal, ByVal GCIssuence As Decimal, _
                                     ByVal HouseChargeAmount As Decimal, ByVal UnpaidAmount As Decimal, ByVal CashTotalAmount As Decimal, ByVal CheckTotalAmount As Decimal, _
                                     ByVal CCTotalAmount As Decimal, ByVal GCTotalAmount As Decimal, ByVal DCTotalAmount As Decimal, ByVal RefundedAdjustmentAmount As Decimal, _
                                     ByVal CCVisaAmount As Decimal, ByVal CCMasterAmount As Decimal, ByVal CCAMEXAmount As Decimal, ByVal CCDiscoverAmount As Decimal, _
                                     ByVal CCSoloMaestroAmount As Decimal, ByVal NoOfVoids As Integer, ByVal VoidedAmount As Decimal, ByVal AverageTicketAmount As Decimal) As Boolean

        ColunaValorADD2 = False

        OpenFuncao.RotinaErro = "ColunaValorADD2"

        Try
            Dim rowARQUIVO As DataRow = ds.Tables(1).NewRow

            rowARQUIVO("ReportingDate") = ReportingDate
            rowARQUIVO("NoOfSales") = NoOfSales
            rowARQUIVO("TotalSales") = TotalSales
            rowARQUIVO("SalesTaxAmount") = TotalSales * (SalesTaxAmount / 100)
            rowARQUIVO("GCIssuence") = GCIssuence
            rowARQUIVO("HouseChargeAmount") = HouseChargeAmount
            rowARQUIVO("UnpaidAmount") = UnpaidAmount
            rowARQUIVO("CashTotalAmount") = CashTotalAmount
            rowARQUIVO("CheckTotalAmount") = CheckTotalAmount
            rowARQUIVO("CCTotalAmount") = CCTotalAmount
            rowARQUIVO("GCTotalAmount") = GCTotalAmount
            rowARQUIVO("DCTotalAmount") = DCTotalAmount
            rowARQUIVO("RefundedAdjustmentAmount") = RefundedAdjustmentAmount
            rowARQUIVO("CCVisaAmount") = CCVisaAmount
            rowARQUIVO("CCMasterAmount") = CCMasterAmount
            rowARQUIVO("CCAMEXAmount") = CCAMEXAmount
            rowARQUIVO("CCDiscoverAmount") = CCDiscoverAmount
            rowARQUIVO("CCSoloMaestroAmount") = CCSoloMaestroAmount
            rowARQUIVO("NoOfVoids") = NoOfVoids
            rowARQUIVO("VoidedAmount") = VoidedAmount
            rowARQUIVO("AverageTicketAmount") = AverageTicketAmount

            ds.Tables(1).Rows.Add(rowARQUIVO)

            ColunaValorADD2 = True
        Catch ex As Exception
            OpenFuncao.MontaMsgErro(ex.Message, True)
            OpenFuncao.MontaInsertErro(ex.Message)
        End Try
    End Function


End Class
