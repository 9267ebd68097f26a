''' <summary>The daily and weekly XML sales reports and the XML button, sent to the franchise web service stand-in.</summary>
Public Class XmlTests
    ''' <summary>
    ''' Hoje and Corte are read once per test instance, so every date inside a test is computed from
    ''' the same day.
    ''' </summary>
    Private ReadOnly Hoje As Date = Today
    ''' <summary>The weekly cut-off with the sample's Weekly offset 0: the most recent Sunday.</summary>
    Private ReadOnly Corte As Date = Today.AddDays(-Today.DayOfWeek)
    ''' <summary>
    ''' Prepara writes this file empty. The weekly test expects it to be deleted after a weekly
    ''' send, and the refusal test expects it to remain.
    ''' </summary>
    Private ReadOnly Marcador As String = C("C:\Ms\Misterchefnet\Envioxml.txt")

    Private Sub Prepara(ParamArray ajustes As String())
        ' Tests that call Ambiente.Prepara directly run without the marker.
        Ambiente.Prepara(ajustes)
        IO.File.WriteAllText(Marcador, "")
    End Sub

    Private Sub Venda(ByVal dia As Date, ByVal cupom As Integer, ByVal quantidade As Double, ByVal preco As Double, Optional ByVal loja As Integer = 12, Optional ByVal composicao As Integer = 0)
        ' The columns are store, date, receipt, quantity, price and composition flag. The date
        ' goes through AjustaData so it is stored in yyyy-MM-dd form.
        Sql("INSERT INTO [Produto] VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", loja, AjustaData(dia), cupom, quantidade, preco, composicao)
    End Sub

    Private Sub Enviado(ByVal dia As Date, ByVal weekly As Integer)
        ' This marks a day as already sent. Weekly 0 is used for daily reports and 1 for weekly
        ' reports, as the Registros calls show.
        Sql("INSERT INTO [Caixa XML Enviado] VALUES (12, @p0, @p1)", AjustaData(dia), weekly)
    End Sub

    ''' <summary>The report that the service stored, or Nothing.</summary>
    Private Function Recebido(ByVal dia As Date, ByVal tipo As String) As DataSet
        Dim arquivo = IO.Path.Combine(XmlRaiz, "Grupo1/12/" & AjustaData(dia) & "-" & tipo & ".xml")
        If Not IO.File.Exists(arquivo) Then Return Nothing
        Dim relatorio As New DataSet
        relatorio.ReadXml(arquivo)
        Return relatorio
    End Function

    Private Function Registros(ByVal weekly As Integer) As String
        ' SUBSTR keeps only the date part. When no rows match, GROUP_CONCAT gives NULL, and
        ' Convert.ToString turns it into "".
        Return Convert.ToString(Sql("SELECT GROUP_CONCAT([Data], ',') FROM (SELECT SUBSTR([Data], 1, 10) AS [Data] FROM [Caixa XML Enviado] WHERE [Weekly] = @p0 ORDER BY [Data])", weekly))
    End Function

    <Fact>
    Public Sub EnviaCadaDiaPendente()
        Prepara()
        ' The last daily report sent is four days ago, so days -3, -2 and -1 are pending.
        Enviado(Hoje.AddDays(-4), 0)
        Venda(Hoje.AddDays(-3), 1, 2, 10)
        Venda(Hoje.AddDays(-3), 2, 1, 5.5)
        ' The worked figures for day -3 come from these rows. The composition row and store 13 are
        ' left out, giving 2×10 + 5.5 − 0.5 discount = 25 from two receipts. Tax is 2.5 and the
        ' average is 12.5.
        Venda(Hoje.AddDays(-3), 2, 3, 1, composicao:=1)
        Venda(Hoje.AddDays(-3), 9, 1, 99, loja:=13)
        Sql("INSERT INTO [Descontos] VALUES (12, @p0, 0.5)", AjustaData(Hoje.AddDays(-3)))
        Venda(Hoje.AddDays(-1), 3, 1, 8)
        Assert.Equal("", Roda("Timer1_Tick", ""))
        ' Each array holds: day offset, number of sales, total, tax and average ticket. A day with
        ' no sales still produces a report of zeros.
        For Each esperado In {New Object() {-3, 2, 25D, 2.5D, 12.5D}, New Object() {-2, 0, 0D, 0D, 0D}, New Object() {-1, 1, 8D, 0.8D, 8D}}
            Dim dia = Hoje.AddDays(esperado(0))
            Dim linha = Recebido(dia, "Daily").Tables("SalesDetail").Rows(0)
            Assert.Equal({"12", "Store0012", AjustaData(dia)}, {linha("StoreNumber"), linha("UserName"), linha("ReportingDate")})
            Assert.Equal(esperado.Skip(1), {CInt(linha("NoOfSales")), CDec(linha("TotalSales")), CDec(linha("SalesTaxAmount")), CDec(linha("AverageTicketAmount"))})
            Dim nome = "LJ0012DT" & dia.ToString("ddMMyyyy") & "Daily.xml"
            ' The local copy of each report ends in XML\Enviados and no longer in XML.
            Assert.True(IO.File.Exists(C("C:\Ms\MisterChefNet\Dados\XML\Enviados\" & nome)))
            Assert.False(IO.File.Exists(C("C:\Ms\MisterChefNet\Dados\XML\" & nome)))
        Next
        ' The register now holds the old day -4 plus the three days just sent.
        Assert.Equal(String.Join(",", {-4, -3, -2, -1}.Select(Function(d) AjustaData(Hoje.AddDays(d)))), Registros(0))
    End Sub

    <Fact>
    Public Sub EnviaCadaSemanaPendenteEApagaOMarcador()
        Prepara()
        Enviado(Hoje.AddDays(-1), 0)
        ' With the last weekly report at Corte−14, the weeks ending at Corte−7 and at Corte are
        ' pending.
        Enviado(Corte.AddDays(-14), 1)
        Venda(Corte.AddDays(-14), 1, 1, 7)
        Venda(Corte.AddDays(-8), 2, 2, 3)
        Sql("INSERT INTO [Descontos] VALUES (12, @p0, 1)", AjustaData(Corte.AddDays(-10)))
        ' First week (Corte−14 to Corte−8): 7 + 2×3 − 1 discount = 12. Second week (Corte−7 to
        ' Corte−1): 20. The 100 sold on Corte falls in the following week.
        Venda(Corte.AddDays(-1), 3, 1, 20)
        Venda(Corte, 4, 1, 100)
        Assert.Equal("", Roda("Timer1_Tick", ""))
        For Each semana In {New Object() {-7, 12D}, New Object() {0, 20D}}
            Dim fim = Corte.AddDays(semana(0))
            ' A week's report is stored under its last day, fim−1. SalesDetail has seven rows,
            ' fim−7 through fim−1.
            Dim relatorio = Recebido(fim.AddDays(-1), "Weekly")
            Dim resumo = relatorio.Tables("ReportSummary").Rows(0)
            Assert.Equal({AjustaData(fim.AddDays(-7)), AjustaData(fim.AddDays(-1))}, {resumo("FromDate"), resumo("ToDate")})
            Assert.Equal(semana(1), CDec(resumo("GrandTotalAmount")))
            Assert.Equal(Enumerable.Range(-7, 7).Select(Function(d) AjustaData(fim.AddDays(d))), relatorio.Tables("SalesDetail").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ReportingDate"))))
        Next
        Assert.Equal(String.Join(",", {-14, -7, 0}.Select(Function(d) AjustaData(Corte.AddDays(d)))), Registros(1))
        Assert.False(IO.File.Exists(Marcador))
    End Sub

    <Fact>
    Public Sub CorteDepoisDeHojeVoltaUmaSemana()
        ' Weekly=7 puts the cut-off after today on every weekday but Sunday; it must come out as with offset 0.
        Prepara("Weekly=7")
        Enviado(Hoje.AddDays(-1), 0)
        ' Only the week ending at Corte is pending, so exactly one weekly file should appear.
        Enviado(Corte.AddDays(-7), 1)
        Assert.Equal("", Roda("Timer1_Tick", ""))
        Assert.Equal({AjustaData(Corte.AddDays(-1)) & "-Weekly.xml"}, IO.Directory.GetFiles(IO.Path.Combine(XmlRaiz, "Grupo1/12"), "*-Weekly.xml").Select(Function(f) IO.Path.GetFileName(f)))
        Assert.Equal(String.Join(",", {-7, 0}.Select(Function(d) AjustaData(Corte.AddDays(d)))), Registros(1))
    End Sub

    <Fact>
    Public Sub RelatorioRecusadoNaoERegistradoEOMarcadorFica()
        Prepara("Password=errada")
        ' Only yesterday is pending for daily, and no weekly report is registered. This explains
        ' one refusal message of each type.
        Enviado(Hoje.AddDays(-2), 0)
        Dim saida = Roda("Timer1_Tick", "")
        Assert.Equal("[EnviaCaixasNet] Relatório Daily XML não aceito: Wrong UserName or Password" & vbLf & "[EnviaCaixasNet] Relatório Weekly XML não aceito: Wrong UserName or Password" & vbLf, saida)
        ' Refused reports are not registered, so the daily register is unchanged and the weekly
        ' one is empty.
        Assert.Equal(AjustaData(Hoje.AddDays(-2)), Registros(0))
        Assert.Equal("", Registros(1))
        Assert.True(IO.File.Exists(Marcador))
    End Sub

    <Fact>
    Public Sub BotaoXmlEnviaOsDoisRelatorios()
        ' This uses the module's Prepara directly, so there is no marker and no register row. The
        ' button still sends yesterday's daily report and the latest weekly report.
        Ambiente.Prepara()
        Assert.Equal("", Roda("Button3_Click", ""))
        Assert.NotNull(Recebido(Hoje.AddDays(-1), "Daily"))
        Assert.NotNull(Recebido(Corte.AddDays(-1), "Weekly"))
    End Sub
End Class
