''' <summary>
''' The rest of t_MPI_WC: members that give the business unit (Bu) of the plan.
''' </summary>
Partial Public Class t_MPI_WC
    ''' <summary>The business unit of the plan, from the group loaded in the session.</summary>
    Public Function GetBu() As Bu
        Return ERP_RALDATEC.RALDATEC.GetBu(f_Bu_ID)
    End Function
End Class
