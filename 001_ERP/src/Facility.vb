''' <summary>
''' Type of Company.Facility, the production facility a company is given. No member of it is read
''' by the programs; it only travels with the company.
''' </summary>
<Serializable()> _
Public Class Facility
End Class
