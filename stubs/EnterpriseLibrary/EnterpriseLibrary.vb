' Stand-in for the parts of Microsoft.Practices.EnterpriseLibrary that src/ calls: the
' configuration source contract and PolicyInjection.Create. No policies are configured here,
' so Create hands back the new object itself through the requested interface.
Namespace Microsoft.Practices.EnterpriseLibrary.Common.Configuration

    Public Interface IConfigurationSource
    End Interface

End Namespace

Namespace Microsoft.Practices.EnterpriseLibrary.PolicyInjection

    Public NotInheritable Class PolicyInjection
        Private Sub New()
        End Sub

        Public Shared Function Create(Of TObject As New, TInterface)() As TInterface
            Return CType(CObj(New TObject()), TInterface)
        End Function
    End Class

End Namespace
