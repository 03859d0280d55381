Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The laboratory's results; the store's look-ups create one and call nothing on it.</summary>
    Public Class LabResultBLL
    End Class

End Namespace
