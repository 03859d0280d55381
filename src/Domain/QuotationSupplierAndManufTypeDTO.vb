Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>A quotation raised for one manufacturer or one supplier (table quotationmastsupp).</summary>
    Public Class QuotationSupplierAndManufTypeMasterDTO
        ''' <summary>
        ''' Empty means new to SaveMnufAndSupplierQuotation, which fills in the serial after a
        ''' successful save.
        ''' </summary>
        Public Property QUC_SLNO As String
        Public Property QU_NO As String
        Public Property QUC_STCODE As String
        Public Property QUC_MHCODE As String
        Public Property QUC_FINYEAR As String
        ''' <summary>
        ''' Only the date part of QUD_DATE and QUD_EXPIRY is stored.
        ''' </summary>
        Public Property QUD_DATE As Date
        Public Property QUD_EXPIRY As Date
        ''' <summary>
        ''' An empty QUC_MFCODE or SU_CODE is stored as NULL.
        ''' </summary>
        Public Property QUC_MFCODE As String
        Public Property SU_CODE As String
        Public Property QUC_DESC As String
        Public Property QUN_AMOUNT As Decimal
        Public Property QUN_TAX As Decimal
        Public Property QUN_DISCOUNT As Decimal
        Public Property US_CODE As String
        ''' <summary>
        ''' Written with CStr on insert only. An edit leaves the stored flag as it was.
        ''' </summary>
        Public Property QUC_CANCEL As Char
        ''' <summary>
        ''' Logged only when an existing quotation is saved.
        ''' </summary>
        Public Property EditReason As String
        ''' <summary>
        ''' Starts as an empty list, so a quotation with no rows saves only its master row.
        ''' </summary>
        Public Property ListDetail As New List(Of QuotationSupplierAndManufTypeDetailDTO)
    End Class

    ''' <summary>One item row of a quotation (table quotationdetsupp); SAVED and REMOVED are the grid's flags.</summary>
    Public Class QuotationSupplierAndManufTypeDetailDTO
        Public Property QUC_SLNO As String
        ''' <summary>
        ''' Written only when the row is inserted.
        ''' </summary>
        Public Property QUC_MHCODE As String
        Public Property IT_CODE As String
        Public Property MF_CODE As String
        Public Property QUN_QTY As Decimal
        Public Property QUN_FREEQTY As Decimal
        Public Property QUN_RATE As Decimal
        Public Property QUN_MRP As Decimal
        Public Property TX_CODE As String
        Public Property QUN_TAXPER As Decimal
        ''' <summary>
        ''' 'Y' or 'N'. When the rows are read back, this decides whether the stored percent appears
        ''' as TXN_MRPPER or as TXN_PURPER.
        ''' </summary>
        Public Property QUC_TAXONMRP As String
        Public Property QUN_TAXAMT As Decimal
        Public Property QUN_DISPER As Decimal
        Public Property QUN_DISAMT As Decimal
        Public Property QUN_NETUNITRATE As Decimal
        Public Property QUN_NETAMT As Decimal
        Public Property QUC_CANCEL As Char
        ''' <summary>
        ''' "1" makes the save try an update before falling back to an insert.
        ''' </summary>
        Public Property SAVED As String
        ''' <summary>
        ''' "1" deletes the item's rows from the quotation and writes nothing else for it.
        ''' </summary>
        Public Property REMOVED As String
    End Class

End Namespace
