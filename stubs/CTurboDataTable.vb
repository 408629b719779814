' Stand-in for the vendor's data table (IXRIRIO.TurboDataSet): a plain System.Data table.
Namespace IXRIRIO.TurboDataSet

    Public Class CTurboDataTable
        Inherits System.Data.DataTable
    End Class

End Namespace
