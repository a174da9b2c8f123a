''' <summary>
''' Plain record for one revenue line. Each of its two amounts has its own sign string, and no
''' values are checked here.
''' </summary>
Public Class RevenueClass
    Public Property FiscalYear As Integer
    Public Property County As String
    Public Property District As String
    Public Property OCASSource As String
    Public Property AccountNumber As String
    Public Property EstimatedSign As String
    Public Property Estimated As Decimal
    Public Property ActualSign As String
    Public Property Actual As Decimal
End Class
