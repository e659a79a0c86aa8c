<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lsbResultado = New System.Windows.Forms.ListBox()
        Me.btnIncluirPagamento = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtVendedor = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtValor = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnExibir = New System.Windows.Forms.Button()
        Me.btnSair = New System.Windows.Forms.Button()
        Me.btnRetornarObjetos = New System.Windows.Forms.Button()
        Me.btnAdicionarObjetos = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lsbResultado
        '
        Me.lsbResultado.FormattingEnabled = True
        Me.lsbResultado.Location = New System.Drawing.Point(13, 13)
        Me.lsbResultado.Name = "lsbResultado"
        Me.lsbResultado.Size = New System.Drawing.Size(272, 199)
        Me.lsbResultado.TabIndex = 0
        '
        'btnIncluirPagamento
        '
        Me.btnIncluirPagamento.Location = New System.Drawing.Point(18, 140)
        Me.btnIncluirPagamento.Name = "btnIncluirPagamento"
        Me.btnIncluirPagamento.Size = New System.Drawing.Size(177, 36)
        Me.btnIncluirPagamento.TabIndex = 1
        Me.btnIncluirPagamento.Text = "Incluir Pagamento"
        Me.btnIncluirPagamento.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtVendedor)
        Me.GroupBox1.Controls.Add(Me.btnIncluirPagamento)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtValor)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(292, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(219, 199)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Pagamentos"
        '
        'txtVendedor
        '
        Me.txtVendedor.Location = New System.Drawing.Point(18, 98)
        Me.txtVendedor.Name = "txtVendedor"
        Me.txtVendedor.Size = New System.Drawing.Size(177, 20)
        Me.txtVendedor.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Vendedor"
        '
        'txtValor
        '
        Me.txtValor.Location = New System.Drawing.Point(18, 46)
        Me.txtValor.Name = "txtValor"
        Me.txtValor.Size = New System.Drawing.Size(177, 20)
        Me.txtValor.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Valor"
        '
        'btnExibir
        '
        Me.btnExibir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExibir.Location = New System.Drawing.Point(12, 219)
        Me.btnExibir.Name = "btnExibir"
        Me.btnExibir.Size = New System.Drawing.Size(135, 36)
        Me.btnExibir.TabIndex = 3
        Me.btnExibir.Text = "Exibir Processamento"
        Me.btnExibir.UseVisualStyleBackColor = True
        '
        'btnSair
        '
        Me.btnSair.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSair.Location = New System.Drawing.Point(436, 219)
        Me.btnSair.Name = "btnSair"
        Me.btnSair.Size = New System.Drawing.Size(75, 36)
        Me.btnSair.TabIndex = 4
        Me.btnSair.Text = "Sair"
        Me.btnSair.UseVisualStyleBackColor = True
        '
        'btnRetornarObjetos
        '
        Me.btnRetornarObjetos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRetornarObjetos.Location = New System.Drawing.Point(150, 219)
        Me.btnRetornarObjetos.Name = "btnRetornarObjetos"
        Me.btnRetornarObjetos.Size = New System.Drawing.Size(135, 36)
        Me.btnRetornarObjetos.TabIndex = 3
        Me.btnRetornarObjetos.Text = "Retornar Objetos"
        Me.btnRetornarObjetos.UseVisualStyleBackColor = True
        '
        'btnAdicionarObjetos
        '
        Me.btnAdicionarObjetos.Location = New System.Drawing.Point(292, 219)
        Me.btnAdicionarObjetos.Name = "btnAdicionarObjetos"
        Me.btnAdicionarObjetos.Size = New System.Drawing.Size(128, 36)
        Me.btnAdicionarObjetos.TabIndex = 5
        Me.btnAdicionarObjetos.Text = "Adicionar Objetos"
        Me.btnAdicionarObjetos.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(523, 264)
        Me.Controls.Add(Me.btnAdicionarObjetos)
        Me.Controls.Add(Me.btnSair)
        Me.Controls.Add(Me.btnRetornarObjetos)
        Me.Controls.Add(Me.btnExibir)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lsbResultado)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EF - Comandos SQL"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lsbResultado As System.Windows.Forms.ListBox
    Friend WithEvents btnIncluirPagamento As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtVendedor As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtValor As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnExibir As System.Windows.Forms.Button
    Friend WithEvents btnSair As System.Windows.Forms.Button
    Friend WithEvents btnRetornarObjetos As System.Windows.Forms.Button
    Friend WithEvents btnAdicionarObjetos As System.Windows.Forms.Button

End Class
