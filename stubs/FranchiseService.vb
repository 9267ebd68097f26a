' Stand-in for the franchise's XML web service, which can't be had here: an HTTP service
' (HttpListener on 127.0.0.1), started as "Stubs.exe PORT FOLDER USERNAME PASSWORD" with the store
' account it accepts. It takes POST /Daily?grupo=G and POST /Weekly?grupo=G with a Sales report,
' refuses (400, saying why) one that is not of that kind or not of that account, and stores each
' accepted report as FOLDER/G/<StoreNumber>/<date>-<kind>.xml.
Public Module FranchiseService
    Public Sub Main(ByVal args As String())
        Dim ouvinte As New Net.HttpListener
        ouvinte.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        ouvinte.Start()
        Do
            Dim contexto As Net.HttpListenerContext = ouvinte.GetContext()
            Dim resposta As String = "OK"
            Try
                Recebe(contexto.Request, args(1), args(2), args(3))
            Catch ex As Exception
                resposta = ex.Message
                contexto.Response.StatusCode = 400
            End Try
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(resposta)
            contexto.Response.OutputStream.Write(bytes, 0, bytes.Length)
            contexto.Response.Close()
        Loop
    End Sub

    Private Sub Recebe(ByVal pedido As Net.HttpListenerRequest, ByVal pasta As String, ByVal usuario As String, ByVal senha As String)
        Dim tipo As String = pedido.Url.AbsolutePath.Trim("/"c)
        Dim xml As String = New IO.StreamReader(pedido.InputStream, Text.Encoding.UTF8).ReadToEnd()
        Dim relatorio As New DataSet
        relatorio.ReadXml(New IO.StringReader(xml))
        If relatorio.DataSetName <> "Sales" OrElse Not relatorio.Tables.Contains("SalesDetail") Then Throw New Exception("Not a Sales report")
        Dim dias As DataTable = relatorio.Tables("SalesDetail")
        Dim conta As DataRow
        Dim data As String
        If tipo = "Daily" AndAlso relatorio.Tables.Count = 1 AndAlso dias.Rows.Count = 1 Then
            conta = dias.Rows(0)
            data = conta("ReportingDate")
        ElseIf tipo = "Weekly" AndAlso relatorio.Tables.Count = 2 AndAlso relatorio.Tables.Contains("ReportSummary") AndAlso relatorio.Tables("ReportSummary").Rows.Count = 1 AndAlso dias.Rows.Count = 7 Then
            conta = relatorio.Tables("ReportSummary").Rows(0)
            data = conta("ToDate")
        Else
            Throw New Exception("Not a " & tipo & " report: a daily one holds one SalesDetail row, a weekly one a ReportSummary row and its seven SalesDetail days")
        End If
        If conta("UserName").ToString() <> usuario OrElse conta("Password").ToString() <> senha Then Throw New Exception("Wrong UserName or Password")
        Dim destino As String = IO.Path.Combine(pasta, pedido.QueryString("grupo"), conta("StoreNumber").ToString())
        IO.Directory.CreateDirectory(destino)
        IO.File.WriteAllText(IO.Path.Combine(destino, data & "-" & tipo & ".xml"), xml)
    End Sub
End Module
