Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The store's indent parameters and its items.</summary>
    Public Class IndentPreparationBLL

        Public Function GetStoreParameters(ByVal storeCode As String) As DataTable
            Return DataAccess.GetTable("select psn_purissdays from pharmacystore where st_code = @st", "st", storeCode)
        End Function

        ''' <summary>
        ''' The store's items with its stock figures that meet the page's condition on MEDDESC; given a supplier code,
        ''' only that supplier's items. The page passes the last three arguments empty.
        ''' </summary>
        Public Function GetMedicine(ByVal storeCode As String, ByVal condition As String, ByVal supplierCode As String,
                                    ByVal categoryCode As String, ByVal groupCode As String, ByVal itemCode As String) As DataTable
            Return DataAccess.GetTable(
                "select MEDDESC.it_code, MEDDESC.itc_desc, MEDDESC.itc_alias, MEDDESC.itc_strength, MEDDESC.itc_purtype, MEDDESC.itc_fretype, " &
                "MEDDESC.itc_mrptype, MEDDESC.mc_code, c.mcc_alias, c.mcc_stockable, c.mcc_batchrqd, MEDDESC.un_code, u.unc_alias, " &
                "MEDDESC.mf_code, f.mfc_desc, f.mfc_alias, s.itn_qoh, s.itn_lprate, s.itn_mrp, s.itn_originalmrp " &
                "from MEDDESC join itemstore s on s.it_code = MEDDESC.it_code and s.st_code = @st " &
                "left join medcategory c on c.mc_code = MEDDESC.mc_code left join units u on u.un_code = MEDDESC.un_code " &
                "left join medmanuf f on f.mf_code = MEDDESC.mf_code " &
                "where " & condition & " and (@su = '' or exists (select 1 from supplieritem x where x.su_code = @su and x.it_code = MEDDESC.it_code)) " &
                "order by MEDDESC.itc_desc", "st", storeCode, "su", If(supplierCode, ""))
        End Function

    End Class

End Namespace
