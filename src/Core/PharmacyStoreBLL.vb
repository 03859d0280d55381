Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The pharmacy store's parameters, masters and manufacturer- or supplier-wise quotations.</summary>
    Public Class PharmacyStoreBLL

        ''' <summary>A quotation with its supplier or manufacturer, its expiry and how far the supplier selection has used it.</summary>
        Private Const QuotationSql As String =
            "quotationmastsupp.quc_slno, quotationmastsupp.qu_no, quotationmastsupp.qud_date, quotationmastsupp.qud_expiry, " &
            "quotationmastsupp.su_code, SUPPLIER.suc_name, quotationmastsupp.quc_mfcode, MEDMANUF.mfc_desc, quotationmastsupp.quc_desc, " &
            "quotationmastsupp.qun_amount, quotationmastsupp.qun_tax, quotationmastsupp.qun_discount, quotationmastsupp.quc_cancel, users.usc_name, " &
            "case when quotationmastsupp.qud_expiry < current_date then 'Y' else 'N' end as expiry, " &
            "(select count(*) from supplierselection where supplierselection.quc_slno = quotationmastsupp.quc_slno) as selectionprocess " &
            "from quotationmastsupp left join SUPPLIER on SUPPLIER.su_code = quotationmastsupp.su_code " &
            "left join MEDMANUF on MEDMANUF.mf_code = quotationmastsupp.quc_mfcode " &
            "left join users on users.us_code = quotationmastsupp.us_code "

        ''' <summary>
        ''' Zeros stand when the lookup finds nothing. The join on the store does not depend on the
        ''' hospital row, so an unknown store only leaves PSN_GRNQTYDECIMAL at 0. An unknown
        ''' hospital returns no rows and leaves both at 0.
        ''' </summary>
        Public Function LoadCommonParameters(ByVal storeCode As String, ByVal hoCode As String) As StoreParameterDto
            Dim parameters As New StoreParameterDto
            Dim table As DataTable = DataAccess.GetTable(
                "select h.hon_inventorydecimal, s.psn_grnqtydecimal from hospital h left join pharmacystore s on s.st_code = @st where h.mh_code = @ho",
                "st", storeCode, "ho", hoCode)
            If table.Rows.Count > 0 Then
                ' The capital column names come from GetTable, which upper-cases every column. A
                ' NULL column is skipped, so its property keeps its default of 0.
                If Not IsDBNull(table.Rows(0).Item("HON_INVENTORYDECIMAL")) Then parameters.HON_INVENTORYDECIMAL = table.Rows(0).Item("HON_INVENTORYDECIMAL")
                If Not IsDBNull(table.Rows(0).Item("PSN_GRNQTYDECIMAL")) Then parameters.PSN_GRNQTYDECIMAL = table.Rows(0).Item("PSN_GRNQTYDECIMAL")
            End If
            Return parameters
        End Function

        ''' <summary>
        ''' Every column of the store's row, named in capitals. The table is empty when the code
        ''' matches no store.
        ''' </summary>
        Public Function GetStoreParams(ByVal storeCode As String) As DataTable
            Return DataAccess.GetTable("select * from pharmacystore where st_code = @st", "st", storeCode)
        End Function

        ''' <summary>
        ''' The store must belong to the hospital. If the pair does not match, the table has no
        ''' rows.
        ''' </summary>
        Public Function GetPurchaseOrderParameters(ByVal storeCode As String, ByVal hoCode As String) As DataTable
            Return DataAccess.GetTable("select psc_supp_item from pharmacystore where st_code = @st and mh_code = @ho", "st", storeCode, "ho", hoCode)
        End Function

        ''' <summary>
        ''' There is no filter, so this returns every hospital's row.
        ''' </summary>
        Public Function GetInventorySettingsForHospital() As DataTable
            Return DataAccess.GetTable("select * from hospital")
        End Function

        ''' <summary>The store's next quotation number: one above its highest, 1 for its first.</summary>
        Public Function GetQuotationNoSupplierAndManufType(ByVal storeCode As String) As String
            ' The cast compares the numbers as integers, not as text. For example, saved numbers
            ' "9" and "10" give "11", not "10". The number is read outside any transaction.
            Return CStr(DataAccess.GetValue("select coalesce(max(cast(qu_no as integer)), 0) + 1 from quotationmastsupp where quc_stcode = @st", "st", storeCode))
        End Function

        ''' <summary>The store's suppliers whose name holds the filter; the page passes the third argument empty.</summary>
        Public Function GetSupplier(ByVal storeCode As String, ByVal filter As String, ByVal supplierType As String) As DataTable
            ' strpos of the upper-cased filter in the upper-cased name makes the search a
            ' case-insensitive substring match. For example, "neil" finds "O'NEIL PHARMA". Only
            ' suppliers linked to the store through supplierstore appear. A filter of Nothing is
            ' sent as NULL and matches no row.
            Return DataAccess.GetTable(
                "select s.su_code, s.suc_name from supplier s join supplierstore ss on ss.su_code = s.su_code and ss.st_code = @st " &
                "where strpos(upper(s.suc_name), upper(@f)) > 0 order by s.suc_name", "st", storeCode, "f", filter)
        End Function

        Public Function GetManufacturer(ByVal filter As String) As DataTable
            ' The same case-insensitive substring match as GetSupplier, over every manufacturer,
            ' sorted by description.
            Return DataAccess.GetTable("select mf_code, mfc_desc from medmanuf where strpos(upper(mfc_desc), upper(@f)) > 0 order by mfc_desc", "f", filter)
        End Function

        Public Function GetTaxes(ByVal filter As String) As DataTable
            ' The same case-insensitive substring match as GetSupplier, over the tax descriptions.
            ' The purchase, MRP and sales percentages come back with each tax.
            Return DataAccess.GetTable(
                "select tx_code, txc_desc, txn_purper, txn_mrpper, txn_salper, txc_freeqtytax from taxes where strpos(upper(txc_desc), upper(@f)) > 0 order by txc_desc",
                "f", filter)
        End Function

        ''' <summary>Stores a new quotation (no QUC_SLNO) or the edit of a saved one, in one transaction; Nothing when it fails.</summary>
        Public Function SaveMnufAndSupplierQuotation(ByVal dto As QuotationSupplierAndManufTypeMasterDTO) As QuotationSupplierAndManufTypeMasterDTO
            ' Any failure, from opening the connection to the commit, is logged and returns
            ' Nothing. The transaction is then disposed uncommitted, so none of its writes stay.
            Try
                Using connection As NpgsqlConnection = DataAccess.OpenConnection()
                    Using transaction As NpgsqlTransaction = connection.BeginTransaction()
                        ' One name/value list serves both the insert and the update. The update's
                        ' SQL sets neither number, store, hospital, financial year nor cancel
                        ' flag, so an edit keeps them as first saved. Both dates lose their time
                        ' part. An empty manufacturer or supplier code is sent as NULL.
                        Dim master As Object() = {"no", dto.QU_NO, "st", dto.QUC_STCODE, "ho", dto.QUC_MHCODE, "fy", dto.QUC_FINYEAR,
                            "date", dto.QUD_DATE.Date, "expiry", dto.QUD_EXPIRY.Date, "mf", NullIfEmpty(dto.QUC_MFCODE), "su", NullIfEmpty(dto.SU_CODE),
                            "desc", dto.QUC_DESC, "amount", dto.QUN_AMOUNT, "tax", dto.QUN_TAX, "discount", dto.QUN_DISCOUNT, "us", dto.US_CODE,
                            "cancel", CStr(dto.QUC_CANCEL)}
                        ' An empty or Nothing QUC_SLNO is the only test for a new quotation. Any
                        ' value takes the update path.
                        Dim isNew As Boolean = String.IsNullOrEmpty(dto.QUC_SLNO)
                        Dim slno As Integer
                        If isNew Then
                            ' The serial number comes from the sequence inside the transaction. A
                            ' sequence value is not given back on rollback, so a failed save still
                            ' uses one up.
                            slno = CInt(DataAccess.CreateCommand(connection, transaction, "select nextval('quotationmastsupp_seq')").ExecuteScalar())
                            ' Appending {"slno", slno} keeps the array in alternating name/value
                            ' pairs, as CreateCommand reads them.
                            DataAccess.CreateCommand(connection, transaction,
                                "insert into quotationmastsupp (quc_slno, qu_no, quc_stcode, quc_mhcode, quc_finyear, qud_date, qud_expiry, quc_mfcode, su_code, " &
                                "quc_desc, qun_amount, qun_tax, qun_discount, us_code, qud_entrydate, quc_cancel) values (@slno, @no, @st, @ho, @fy, @date, @expiry, " &
                                "@mf, @su, @desc, @amount, @tax, @discount, @us, now(), @cancel)", master.Concat({"slno", slno}).ToArray()).ExecuteNonQuery()
                        Else
                            ' A QUC_SLNO that is not a number throws here, and the Catch turns
                            ' that into Nothing.
                            slno = CInt(dto.QUC_SLNO)
                            DataAccess.CreateCommand(connection, transaction,
                                "update quotationmastsupp set qud_date = @date, qud_expiry = @expiry, quc_mfcode = @mf, su_code = @su, quc_desc = @desc, " &
                                "qun_amount = @amount, qun_tax = @tax, qun_discount = @discount, us_code = @us where quc_slno = @slno",
                                master.Concat({"slno", slno}).ToArray()).ExecuteNonQuery()
                            ' Each edit adds one log row with its reason and user. A new quotation
                            ' gets no log row.
                            DataAccess.CreateCommand(connection, transaction,
                                "insert into quotationeditlog (quc_slno, qul_reason, us_code, qud_editdate) values (@slno, @reason, @us, now())",
                                "slno", slno, "reason", dto.EditReason, "us", dto.US_CODE).ExecuteNonQuery()
                        End If

                        ' Removed rows go first, so that an item taken out and added again ends as the new row.
                        For Each detail As QuotationSupplierAndManufTypeDetailDTO In dto.ListDetail.Where(Function(d) d.REMOVED = "1")
                            ' This deletes every row of the item in the quotation, not just one.
                            DataAccess.CreateCommand(connection, transaction, "delete from quotationdetsupp where quc_slno = @slno and it_code = @it",
                                "slno", slno, "it", detail.IT_CODE).ExecuteNonQuery()
                        Next
                        ' Rows are written in the grid's order after all deletes have run.
                        For Each detail As QuotationSupplierAndManufTypeDetailDTO In dto.ListDetail.Where(Function(d) d.REMOVED <> "1")
                            ' One list serves both statements. Only the insert uses the cancel
                            ' flag and hospital code, so an updated row keeps the ones it was
                            ' stored with.
                            Dim values As Object() = {"slno", slno, "it", detail.IT_CODE, "mf", detail.MF_CODE, "qty", detail.QUN_QTY, "freeqty", detail.QUN_FREEQTY,
                                "rate", detail.QUN_RATE, "mrp", detail.QUN_MRP, "tx", detail.TX_CODE, "taxper", detail.QUN_TAXPER, "taxonmrp", detail.QUC_TAXONMRP,
                                "taxamt", detail.QUN_TAXAMT, "disper", detail.QUN_DISPER, "disamt", detail.QUN_DISAMT, "unitrate", detail.QUN_NETUNITRATE,
                                "netamt", detail.QUN_NETAMT, "cancel", CStr(detail.QUC_CANCEL), "ho", detail.QUC_MHCODE}
                            ' Staying 0 means the row must be inserted.
                            Dim updated As Integer = 0
                            ' An update is tried only for a row the grid marks as saved, on a
                            ' quotation that already exists. On a new quotation every row is
                            ' inserted.
                            If Not isNew AndAlso detail.SAVED = "1" Then
                                updated = DataAccess.CreateCommand(connection, transaction,
                                    "update quotationdetsupp set mf_code = @mf, qun_qty = @qty, qun_freeqty = @freeqty, qun_rate = @rate, qun_mrp = @mrp, tx_code = @tx, " &
                                    "qun_taxper = @taxper, quc_taxonmrp = @taxonmrp, qun_taxamt = @taxamt, qun_disper = @disper, qun_disamt = @disamt, " &
                                    "qun_netunitrate = @unitrate, qun_netamt = @netamt where quc_slno = @slno and it_code = @it", values).ExecuteNonQuery()
                            End If
                            ' An update that touched no row falls back to an insert. For example,
                            ' an item removed and added again was deleted above, so its update
                            ' matches 0 rows and the row is inserted fresh.
                            If updated = 0 Then
                                DataAccess.CreateCommand(connection, transaction,
                                    "insert into quotationdetsupp (quc_slno, it_code, mf_code, qun_qty, qun_freeqty, qun_rate, qun_mrp, tx_code, qun_taxper, quc_taxonmrp, " &
                                    "qun_taxamt, qun_disper, qun_disamt, qun_netunitrate, qun_netamt, quc_cancel, quc_mhcode) values (@slno, @it, @mf, @qty, @freeqty, " &
                                    "@rate, @mrp, @tx, @taxper, @taxonmrp, @taxamt, @disper, @disamt, @unitrate, @netamt, @cancel, @ho)", values).ExecuteNonQuery()
                            End If
                        Next
                        ' The commit comes before the serial is written into the DTO. A failing
                        ' commit therefore leaves the caller's QUC_SLNO as it was.
                        transaction.Commit()
                        ' The returned object is the caller's own DTO. Once it holds the serial,
                        ' the next save of it takes the update path.
                        dto.QUC_SLNO = CStr(slno)
                        Return dto
                    End Using
                End Using
            Catch ex As Exception
                ' No user code or page name is known here, so both log fields are left empty.
                Dim _genFun As New GenFunction
                _genFun.AddToLogFile("Method : SaveMnufAndSupplierQuotation , Exception: " + ex.Message, ex, "", "")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Through CreateCommand, Nothing becomes DBNull. An empty code is therefore stored as
        ''' NULL.
        ''' </summary>
        Private Shared Function NullIfEmpty(ByVal code As String) As String
            Return If(String.IsNullOrEmpty(code), Nothing, code)
        End Function

        ''' <summary>
        ''' QuotationSql ends with a space, so "where" can follow it directly. A slno that is not a
        ''' number throws from CInt before any query runs.
        ''' </summary>
        Public Function GetManufAndSupplierWiseQutationMasterData(ByVal slno As String) As DataTable
            Return DataAccess.GetTable("select " & QuotationSql & "where quotationmastsupp.quc_slno = @slno", "slno", CInt(slno))
        End Function

        ''' <summary>The quotation's rows as the page's item grid holds them: all saved, none removed.</summary>
        Public Function GetManufAndSupplierWiseQutationDetailData(ByVal slno As String) As DataTable
            ' row_number gives display numbers 1..n in stored order. The constants saved 1 and
            ' removed 0 are the flags SaveMnufAndSupplierQuotation reads back. The stored percent
            ' goes to one column by QUC_TAXONMRP: 12 with 'Y' gives TXN_PURPER 0 and TXN_MRPPER
            ' 12. With 'N' it gives TXN_PURPER 12 and TXN_MRPPER from the tax master.
            Return DataAccess.GetTable(
                "select row_number() over (order by d.qun_slno) as slno, i.itc_desc, d.it_code, f.mfc_alias, d.mf_code, d.qun_qty, d.qun_freeqty, " &
                "d.qun_rate, d.qun_mrp, t.txc_desc, d.tx_code, d.qun_taxamt, d.qun_disper, d.qun_disamt, d.qun_netunitrate, d.qun_netamt as value, " &
                "i.itc_strength, 1 as saved, 0 as removed, case when d.quc_taxonmrp = 'N' then d.qun_taxper else 0 end as txn_purper, " &
                "case when d.quc_taxonmrp = 'Y' then d.qun_taxper else t.txn_mrpper end as txn_mrpper, t.txc_freeqtytax " &
                "from quotationdetsupp d left join meddesc i on i.it_code = d.it_code left join medmanuf f on f.mf_code = d.mf_code " &
                "left join taxes t on t.tx_code = d.tx_code where d.quc_slno = @slno order by d.qun_slno", "slno", CInt(slno))
        End Function

        ''' <summary>The store's quotations for the hospital, newest first, narrowed by the page's own condition string.</summary>
        Public Function GetSavedManufAndSupplierWiseQuotations(ByVal conditions As String, ByVal storeCode As String, ByVal hoCode As String) As DataTable
            ' The conditions are appended after the hospital filter, so they must begin with "
            ' and". The row numbers are computed after the WHERE, so they run 1..n over the
            ' narrowed set. "order by slno" sorts on that number, since the serial column's own
            ' name is quc_slno.
            Return DataAccess.GetTable(
                "select row_number() over (order by quotationmastsupp.qud_date desc, quotationmastsupp.quc_slno desc) as slno, " & QuotationSql &
                "where quotationmastsupp.quc_stcode = @st and quotationmastsupp.quc_mhcode = @ho " & conditions & " order by slno", "st", storeCode, "ho", hoCode)
        End Function

        ''' <summary>Marks the quotation cancelled with the reason, the user and the time; False when there is no such quotation.</summary>
        Public Function CancelQuotationManuFacturAndSupplierWise(ByVal slno As String, ByVal reason As String, ByVal userCode As String, ByVal hoCode As String) As Boolean
            ' A matching row is updated even if it is already cancelled. Its reason, user and time
            ' are replaced, and the result is still True. A serial of another hospital updates
            ' nothing and gives False.
            Using connection As NpgsqlConnection = DataAccess.OpenConnection()
                Return DataAccess.CreateCommand(connection, Nothing,
                    "update quotationmastsupp set quc_cancel = 'Y', quc_cancelreason = @reason, quc_canceluser = @us, qud_canceldate = now() " &
                    "where quc_slno = @slno and quc_mhcode = @ho", "slno", CInt(slno), "reason", reason, "us", userCode, "ho", hoCode).ExecuteNonQuery() > 0
            End Using
        End Function

    End Class

End Namespace
