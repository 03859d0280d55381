Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The hospital's general settings.</summary>
    Public Class SettingsBLL

        ''' <summary>The code of the financial year that holds the date.</summary>
        Public Function GetFinancialYear(ByVal day As Date) As String
            Return CStr(DataAccess.GetValue("select fy_code from finyear where @day between fyd_from and fyd_to", "day", day.Date))
        End Function

    End Class

End Namespace
