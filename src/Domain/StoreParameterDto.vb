Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>The hospital's and the store's common parameters that the store's pages read on opening.</summary>
    Public Class StoreParameterDto
        Public Property HON_INVENTORYDECIMAL As Integer
        Public Property PSN_GRNQTYDECIMAL As Integer
    End Class

End Namespace
