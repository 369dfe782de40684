''' <summary>
''' The time step a View_DP groups its rows by, between View_DP.StartDate and EndDate.
''' </summary>
Public Enum DateView
    Day = 1
    Week = 2
    Month = 3
    Year = 4
End Enum
