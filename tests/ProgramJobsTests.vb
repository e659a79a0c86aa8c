Imports System.Threading
Imports System.Windows.Forms
Imports EF_ExecutandoComandosSQL
Imports Xunit

Public Class ProgramJobsTests

    <Fact>
    Public Sub StartOpensForm1WithItsControls()
        Dim start As New Thread(Sub() GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}}))
        start.SetApartmentState(ApartmentState.STA)
        start.Start()
        Dim form As Form1 = Nothing
        For tries = 1 To 100
            form = Application.OpenForms.OfType(Of Form1).FirstOrDefault()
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
End Class
