' Stand-in for Deklarit.Data.IDeklaritTransaction of the Deklarit runtime: what the caller of
' SimpleDataAdapterFactory.GetDeklaritTransaction needs to finish the transaction.
Namespace Deklarit.Data

    Public Interface IDeklaritTransaction
        Sub Commit()
        Sub Rollback()
    End Interface

End Namespace
