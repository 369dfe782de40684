' FacilityDefinition carries one row of the FacilityDefinition table: it is built from a DataRow
' or loaded by ID, and Save writes its fields as a new row. FacilityDefinitionSet wraps a
' one-based Visual Basic Collection of these objects, with lookup by position, key or ID, and with
' insertion and removal by object identity.
Imports DataControl

Public Class FacilityDefinition
    Private mID As Long
    Public Property ID() As Long
        Get
            Return mID
        End Get
        Set(value As Long)
            mID = value
        End Set
    End Property
    Private mFacilityDifinition As String
    Public Property FacilityDifinition() As String
        Get
            Return mFacilityDifinition
        End Get
        Set(value As String)
            mFacilityDifinition = value
        End Set
    End Property

    Private mFacilityDefinitionNo As String
    Public Property FacilityDefinitionNo() As String
        Get
            Return mFacilityDefinitionNo
        End Get
        Set(value As String)
            mFacilityDefinitionNo = value
        End Set
    End Property

    Private mUsage As String
    Public Property Usage() As String
        Get
            Return mUsage
        End Get
        Set(value As String)
            mUsage = value
        End Set
    End Property

    Private mSupplier As String
    Public Property Supplier() As String
        Get
            Return mSupplier
        End Get
        Set(value As String)
            mSupplier = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Byte, so a Facility_Type outside 0 to 255 fails when the row is read.
    ''' </summary>
    Private mFacilityType As Byte
    Public Property FacilityType() As Byte
        Get
            Return mFacilityType
        End Get
        Set(value As Byte)
            mFacilityType = value
        End Set
    End Property

    Private mRemark As String
    Public Property Remark() As String
        Get
            Return mRemark
        End Get
        Set(value As String)
            mRemark = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' All columns written by Save are read from the row. Remark, number, usage and supplier go
    ''' through DC.NotNull, a null type through DC.Isnull as 0.
    ''' </summary>
    Public Sub New(ByVal Dr As DataRow)
        ' ID and Facility_Definition get no null handling, so a DBNull in either one fails the
        ' conversion.
        Me.mID = Dr("ID")
        Me.mFacilityDifinition = Dr("Facility_Definition")
        Me.mFacilityDefinitionNo = DC.NotNull(Dr("Facility_Definition_No"))
        Me.mFacilityType = DC.Isnull(Dr("Facility_Type"), 0)
        Me.mUsage = DC.NotNull(Dr("Facility_Usage"))
        Me.mSupplier = DC.NotNull(Dr("Facility_Supplier"))
        Me.mRemark = DC.NotNull(Dr("Remark"))
    End Sub
    ''' <summary>
    ''' Loads by ID through the DataRow constructor; when no row matches and DC.GetRow returns
    ''' Nothing, the first column read throws.
    ''' </summary>
    Public Sub New(ByVal ID As Long)
        Me.New(DC.GetRow("Select * From FacilityDefinition Where ID=" & ID))
    End Sub
    ''' <summary>
    ''' Always inserts: ID is left out of the column list and mID is not updated from the new row,
    ''' so saving twice stores two rows. Text goes through DC.Y before quoting, and FacilityType is
    ''' written as a number.
    ''' </summary>
    Public Sub Save()
        DC.ExecuteNonQuery("Insert Into FacilityDefinition (Facility_Definition,Facility_Definition_No,Facility_Type,Facility_Usage,Facility_Supplier,Remark) Values ('" & DC.Y(mFacilityDifinition) & "','" & DC.Y(mFacilityDefinitionNo) & "'," & mFacilityType & ",'" & DC.Y(mUsage) & "','" & DC.Y(mSupplier) & "','" & DC.Y(mRemark) & "')")
    End Sub
End Class
Public Class FacilityDefinitionSet
    Private mCol As Collection
    Public Sub New()
        mCol = New Collection
    End Sub
    Public Sub New(ByVal datarow As DataRow)
        mCol = New Collection
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    ''' <summary>
    ''' Positions start at 1; the String overload looks up the key passed to Add.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As FacilityDefinition
        Get
            Return mCol.Item(index)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As String) As FacilityDefinition
        Get
            Return mCol.Item(index)
        End Get
    End Property
    ''' <summary>
    ''' Checks each item's ID in turn and returns Nothing when none matches.
    ''' </summary>
    Public Function GetItemByID(ByVal ID As Integer) As FacilityDefinition
        For i = 1 To mCol.Count
            If Item(i).ID = ID Then
                Return Item(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' IndexOfItem turns Before and After into positions, or into Nothing when an item is not given
    ''' or not found, and Collection.Add treats Nothing as absent. With A and B stored, Add(C,
    ''' Before:=B) passes position 2 and the order becomes A, C, B. Collection.Add rejects a call
    ''' that sets both.
    ''' </summary>
    Public Sub Add(ByVal FacilityDefinition As FacilityDefinition, Optional ByVal key As String = Nothing, Optional ByVal Before As FacilityDefinition = Nothing, Optional ByVal After As FacilityDefinition = Nothing)
        mCol.Add(FacilityDefinition, key, IndexOfItem(Before), IndexOfItem(After))
    End Sub
    ''' <summary>
    ''' FacilityDefinition does not override Equals, so Object.Equals compares references and only
    ''' the same instance matches.
    ''' </summary>
    Private Function IndexOfItem(ByVal FacilityDefinition As FacilityDefinition) As Object
        If FacilityDefinition Is Nothing Then Return Nothing
        For i = 1 To mCol.Count
            If Object.Equals(mCol.Item(i), FacilityDefinition) Then Return i
        Next
        Return Nothing
    End Function
    Public Sub Remove(ByVal index As Integer)
        mCol.Remove(index)
    End Sub
    Public Sub Remove(ByVal index As String)
        mCol.Remove(index)
    End Sub
    ''' <summary>
    ''' Removes only the first matching instance and does nothing when the instance is absent.
    ''' </summary>
    Public Sub Remove(ByVal FacilityDefinition As FacilityDefinition)
        For i = 1 To mCol.Count
            If Object.Equals(mCol.Item(i), FacilityDefinition) Then
                mCol.Remove(i)
                Exit Sub
            End If
        Next

    End Sub
End Class
