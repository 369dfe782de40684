''' <summary>
''' Base of the sale report calculations (SaleReport2018_Company): the year and month the calculation object was
''' made in. A report that runs over a date range of its own (Real_Time_Stat_Sale_Single_Product) resets its
''' report period to these before it starts.
''' </summary>
Public Class SaleReportParentCalc
    ''' <summary>
    ''' Year of the month the object was made in.
    ''' </summary>
    Protected _Ye As Integer = Today.Year
    ''' <summary>
    ''' Month (1-12) of the month the object was made in.
    ''' </summary>
    Protected _Mo As Integer = Today.Month
End Class
