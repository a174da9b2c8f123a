''' <summary>
''' Plain record for one expenditure line as GetExpenditures slices it. Each of the three amounts
''' keeps its own sign string, and no values are checked here.
''' </summary>
Public Class ExpenditureClass

    Public Property FiscalYear As Integer
    Public Property County As String
    Public Property District As String
    Public Property AccountNumber As String
    Public Property AppropriatedSign As String
    Public Property Appropriated As Decimal
    Public Property EncumberedSign As String
    Public Property Encumbered As Decimal
    Public Property ExpendedSign As String
    Public Property Expended As Decimal
    Public Property OCASFunction As String

End Class
