' Form button handlers store and list payments through the CadastroEntities context, using both
' raw SQL commands and DbSet operations. Each handler creates its own context in a Using block, so
' nothing is tracked from one click to the next. The only state that outlives a click is the
' contador field. Results and errors are written to lsbResultado.
Imports System.Data.Common
Imports System.Data.SqlClient

Public Class Form1
    ''' <summary>
    ''' Running total of rows reported by ExecuteSqlCommand. It starts at 0 and persists for the
    ''' life of the form, so the message shows every row inserted since the form opened, not just
    ''' the latest insert.
    ''' </summary>
    Dim contador As Integer
    Private Sub btnSair_Click(sender As Object, e As EventArgs) Handles btnSair.Click
        Me.Close()
    End Sub

    Private Sub btnIncluirPagamento_Click(sender As Object, e As EventArgs) Handles btnIncluirPagamento.Click

        Dim valor As Double
        ' Parses with the current culture. On bad input the handler reports it and returns before
        ' any database connection is made.
        If Not Double.TryParse(txtValor.Text, valor) Then
            lsbResultado.Items.Add("Valor inválido : " & txtValor.Text)
            Exit Sub
        End If
        Using ctx = New CadastroEntities
            Dim stringDeComando =
            "insert into Pagamentos(valor, vendedor)" & vbCrLf & "values (@valor, @vendedor)"

            ' ExecuteSqlCommand returns the number of rows affected, which is 1 for this
            ' single-row insert, so two successful clicks leave contador at 2.
            contador += ctx.Database.ExecuteSqlCommand(stringDeComando,
                                                       New SqlParameter() With {.ParameterName = "valor", .Value = valor},
                                                       New SqlParameter() With {.ParameterName = "vendedor", .Value = txtVendedor.Text})


            lsbResultado.Items.Add("Comando SQL - Insert Into executado : " & contador.ToString)

        End Using
    End Sub

    Private Sub btnExibir_Click(sender As Object, e As EventArgs) Handles btnExibir.Click

        Using contexto = New CadastroEntities()

            Console.WriteLine("Pagamentos")
            Console.WriteLine("============")

            ' Enumerating the DbSet runs the query, and it must finish inside the Using block
            ' before the context is disposed.
            For Each pagamento In contexto.Pagamentos

                ' The "C" format uses the current culture's currency symbol and decimals.
                lsbResultado.Items.Add("Pagamento : " & pagamento.valor.ToString("C") & " - " & pagamento.vendedor)

            Next
        End Using
    End Sub

    Private Sub btnAdicionarObjetos_Click(sender As Object, e As EventArgs) Handles btnAdicionarObjetos.Click
        Using context = New CadastroEntities()
            context.Pagamentos.Add(New Pagamento() With {.valor = 125, .vendedor = "Microsoft"})
            context.Pagamentos.Add(New Pagamento() With {.valor = 325, .vendedor = "Apple"})
            context.Pagamentos.Add(New Pagamento() With {.valor = 500, .vendedor = "Microsoft"})
            context.Pagamentos.Add(New Pagamento() With {.valor = 100, .vendedor = "Motorola"})

            ' One SaveChanges call sends all four pending inserts together.
            context.SaveChanges()
        End Using
    End Sub

    Private Sub btnRetornarObjetos_Click(sender As Object, e As EventArgs) Handles btnRetornarObjetos.Click
        Using contexto = New CadastroEntities()
            Dim comandoSql = "select * from Pagamentos where vendedor = @Vendedor"

            Dim listaPagamentos As List(Of Pagamento) = contexto.Pagamentos.SqlQuery("Select * from Pagamentos").ToList
            Dim parameters = New DbParameter() {New SqlParameter With {.ParameterName = "Vendedor", .Value = "Microsoft"}}

            ' Database.SqlQuery returns untracked Pagamento objects and runs only when enumerated.
            ' The loop below must stay inside the Using block. The parameter fills @Vendedor, so
            ' only rows whose vendedor is "Microsoft" are returned.
            Dim pagamentos As IEnumerable(Of Pagamento) = contexto.Database.SqlQuery(Of Pagamento)(comandoSql, parameters)

            lsbResultado.Items.Add("Pagamentos incluídos...")
            For Each pagamento In pagamentos
                lsbResultado.Items.Add("Objetos retornados : " & pagamento.vendedor & " - " & pagamento.valor)
            Next
        End Using
    End Sub
End Class
