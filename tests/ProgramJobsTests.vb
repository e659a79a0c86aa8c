Imports System.Threading
Imports System.Windows.Forms
Imports EF_ExecutandoComandosSQL
Imports Xunit

Public Class ProgramJobsTests

    <Fact>
    Public Sub StartOpensForm1WithItsControls()
        Dim others = Application.OpenForms.OfType(Of Form1).ToList()
        Dim start As New Thread(Sub() GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}))
        start.SetApartmentState(ApartmentState.STA)
        start.Start()
        Dim form As Form1 = Nothing
        For tries = 1 To 100
            form = Application.OpenForms.OfType(Of Form1).FirstOrDefault(Function(f) Not others.Contains(f))
            If form IsNot Nothing AndAlso form.Visible Then Exit For
            Thread.Sleep(100)
        Next
        Dim shown = form.Invoke(Function() {form.Text, form.lsbResultado.Visible, form.txtValor.Visible, form.txtVendedor.Visible,
            form.btnIncluirPagamento.Text, form.btnExibir.Text, form.btnRetornarObjetos.Text, form.btnAdicionarObjetos.Text, form.btnSair.Text})
        form.Invoke(Sub() form.Close())
        Assert.True(start.Join(10000))
        Assert.Equal(New Object() {"EF - Comandos SQL", True, True, True,
            "Incluir Pagamento", "Exibir Processamento", "Retornar Objetos", "Adicionar Objetos", "Sair"}, shown)
    End Sub

    <Fact>
    Public Sub SairClosesTheWindow()
        Dim form As New Form1()
        form.Show()
        form.btnSair.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub AdicionarObjetosStoresFourPaymentsEachClick()
        Dim form = FormOnEmptyTable()
        form.btnAdicionarObjetos.PerformClick()
        Assert.Equal({"125,Microsoft", "325,Apple", "500,Microsoft", "100,Motorola"}, StoredPayments())
        form.btnAdicionarObjetos.PerformClick()
        Assert.Equal(8, StoredPayments().Length)
    End Sub

    <Fact>
    Public Sub ExibirListsEveryStoredPayment()
        Dim form = FormOnEmptyTable()
        Assert.Empty(Click(form, form.btnExibir))
        form.btnAdicionarObjetos.PerformClick()
        Assert.Equal({"Pagamento : " & 125D.ToString("C") & " - Microsoft", "Pagamento : " & 325D.ToString("C") & " - Apple",
                      "Pagamento : " & 500D.ToString("C") & " - Microsoft", "Pagamento : " & 100D.ToString("C") & " - Motorola"},
                     Click(form, form.btnExibir))
    End Sub

    <Fact>
    Public Sub IncluirPagamentoCountsTheRowsItInserts()
        Dim form = FormOnEmptyTable()
        form.txtValor.Text = "40" : form.txtVendedor.Text = "Dell"
        Assert.Equal({"Comando SQL - Insert Into executado : 1"}, Click(form, form.btnIncluirPagamento))
        form.txtValor.Text = "60" : form.txtVendedor.Text = "HP"
        Assert.Equal({"Comando SQL - Insert Into executado : 2"}, Click(form, form.btnIncluirPagamento))
        Assert.Equal({"40,Dell", "60,HP"}, StoredPayments())
    End Sub

    <Fact>
    Public Sub IncluirPagamentoWithoutValorStoresNothing()
        Dim form = FormOnEmptyTable()
        form.txtVendedor.Text = "Dell"
        Assert.Equal({"Valor inválido : "}, Click(form, form.btnIncluirPagamento))
        Assert.Empty(StoredPayments())
    End Sub

    <Fact>
    Public Sub RetornarObjetosListsTheMicrosoftPayments()
        Dim form = FormOnEmptyTable()
        form.btnAdicionarObjetos.PerformClick()
        Assert.Equal({"Pagamentos incluídos...", "Objetos retornados : Microsoft - " & 125.00D, "Objetos retornados : Microsoft - " & 500.00D},
                     Click(form, form.btnRetornarObjetos))
    End Sub

    Private Shared Function FormOnEmptyTable() As Form1
        Using context As New CadastroEntities()
            context.Database.ExecuteSqlCommand("delete from Pagamentos")
        End Using
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    Private Shared Function StoredPayments() As String()
        Using context As New CadastroEntities()
            Return context.Pagamentos.AsEnumerable().Select(Function(p) CInt(p.valor) & "," & p.vendedor).ToArray()
        End Using
    End Function

    Private Shared Function Click(form As Form1, button As Button) As String()
        form.lsbResultado.Items.Clear()
        button.PerformClick()
        Return form.lsbResultado.Items.Cast(Of String)().ToArray()
    End Function
End Class
