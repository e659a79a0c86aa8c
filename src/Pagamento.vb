' Defines the Pagamento entity and the context that exposes it as the Pagamentos set.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Public Class Pagamento

    Public Property pagamentoid As Integer

    Public Property valor As Decimal

    Public Property vendedor As String

End Class
Public Class CadastroEntities
    Inherits DbContext
    Public Sub New()
        ' The "name=" prefix makes DbContext take the connection string called CadastroEntities
        ' from the configuration file.
        MyBase.New("name=CadastroEntities")
    End Sub

    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)

        ' Throwing this exception stops Code First model building, so the model must come from the
        ' connection string's model metadata.
        Throw New UnintentionalCodeFirstException()
    End Sub

    Public Property Pagamentos As DbSet(Of Pagamento)
End Class
