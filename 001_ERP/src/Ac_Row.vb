''' <summary>
''' A ledger row just booked by Ac_Title.Inv_Pro_SO_Insert_Row: its Ac_ID in the book's ledger table,
''' which the caller links the row's sale value to.
''' </summary>
Public Class Ac_Row
    Private ReadOnly mAc_ID As Long

    Public Sub New(ByVal Ac_ID As Long)
        mAc_ID = Ac_ID
    End Sub

    Public ReadOnly Property Ac_ID As Long
        Get
            Return mAc_ID
        End Get
    End Property
End Class
