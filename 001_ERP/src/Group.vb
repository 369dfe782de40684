' Holds the group's companies and loads them from the database. Load_V2 or Load_V3 replaces
' Companys with a fresh collection, builds one Company per Company row and points each one back at
' this Group; Load_V3 also hands every company the whole Bu table. Lookups by ID, brief or
' department walk Companys in order and return the first hit, while GetBu, GetBu_BySupplier_ID and
' GetWarehouse walk RALDATECGroup instead. Companys wraps a 1-based VB Collection, so every loop
' over it runs from 1 to Count.
#Region "Imports"
Imports DataControl
Imports ERP_RALDATEC
Imports System.Drawing
Imports System.Data.SqlClient
#End Region
Public Class Group
    ''' <summary>
    ''' mID is a Short behind a Long property, so ID only holds -32768 to 32767; assigning a larger
    ''' value to ID fails when it is converted.
    ''' </summary>
    Private mID As Short, mGroup_Name As String, mCompanys As Companys

#Region " Property  "
    Public Property ID() As Long
        Get
            Return mID
        End Get
        Set(ByVal value As Long)
            mID = value
        End Set
    End Property
    Public Property Group_Name() As String
        Get
            Return mGroup_Name
        End Get
        Set(ByVal value As String)
            mGroup_Name = value
        End Set
    End Property
    Public Property Companys() As Companys
        Get
            Return mCompanys
        End Get
        Set(ByVal value As Companys)
            mCompanys = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the first company whose Brief equals the argument, or Nothing when none matches or
    ''' Companys is Nothing.
    ''' </summary>
    Public Function Get_Company_By_Brief(ByVal Brief As String) As Company
        If mCompanys Is Nothing Then Return Nothing
        For i = 1 To mCompanys.Count
            If mCompanys.Item(i).Brief = Brief Then Return mCompanys.Item(i)
        Next
        Return Nothing
    End Function
#End Region
    Public Sub Load_V2()
        Dim Sql As String, Ds As DataSet, dt As DataTable, dt1 As DataTable
        ' This default name stays when Group_Company has no rows; otherwise the first row's
        ' Group_Company_Name replaces it.
        Group_Name = "集团公司"
        Companys = New Companys
        Sql = "Select * From Group_Company; "
        Sql = Sql & "Select * From Company; "
        ' Both SELECTs run in one batch, so Tables(0) is Group_Company and Tables(1) is Company,
        ' in statement order.
        Ds = DC.GetDataSet(Sql, True)
        dt = Ds.Tables(0)             '集团公司
        dt1 = Ds.Tables(1)       '公司列表
        If dt.Rows.Count > 0 Then Group_Name = dt.Rows(0).Item("Group_Company_Name")
        For i = 0 To dt1.Rows.Count - 1
            Dim C As New Company(dt1.Rows(i))
            ' Each company gets its back-reference to this Group before it joins the collection.
            C.Group = Me
            mCompanys.Add(C)
        Next
    End Sub
    Public Sub Load_V3()
        Dim dt1 As DataTable, dt2 As DataTable, Ds As DataSet
        ' Load_V3 never reads Group_Company, so the group name is always this fixed text.
        Group_Name = "中国·示例集团"
        Companys = New Companys

        Ds = DC.GetDataSet("Select * From Company; " & _
                           "Select * From Bu;", True)
        dt1 = Ds.Tables(0)       '公司列表
        dt2 = Ds.Tables(1)       '车间列表
        For i = 0 To dt1.Rows.Count - 1
            Dim C As New Company(dt1.Rows(i))
            C.Group = Me
            mCompanys.Add(C)
            ' Every company receives the full Bu table, and it is already in Companys and linked
            ' to this Group when Load_Bu runs.
            C.Load_Bu(dt2)
        Next
    End Sub

    Public Sub New()
        mCompanys = New Companys
    End Sub
    Public Sub New(ByVal Load As Boolean)
        Me.New()
        ' Load_V2 runs whatever value Load holds.
        Call Load_V2()
    End Sub

    ''' <summary>
    ''' Returns the first company with that ID, or Nothing.
    ''' </summary>
    Public Function Get_Company(ByVal Company_ID As Short) As Company
        For i = 1 To mCompanys.Count
            If mCompanys.Item(i).ID = Company_ID Then
                Return mCompanys.Item(i)
            End If
        Next
        Return Nothing
    End Function
    Public Sub Clear_Company()
        ' Count is read once when the loop starts, and item 1 is removed on each pass because the
        ' Collection closes the gap; with 3 companies, three Remove(1) calls leave it empty.
        For i = 0 To mCompanys.Count - 1
            Companys.Remove(1)
        Next
    End Sub

    ''' <summary>
    ''' Asks each company in collection order to locate the department and returns the first
    ''' non-Nothing answer, or Nothing if none has it.
    ''' </summary>
    Public Function SearchForDepartment(ByVal Dep_ID As Integer) As Org
        For i = 1 To Companys.Count
            Dim ret As Org
            ret = Companys(i).LocateDepartment(Dep_ID)
            If Not ret Is Nothing Then Return ret
        Next
        Return Nothing
    End Function

#Region "获取车间"
    ''' <summary>
    ''' Searches the RALDATECGroup instance, not this object's own Companys. Returns the first
    ''' workshop with that ID.
    ''' </summary>
    Public Function GetBu(ByVal BU_ID As Long) As Bu
        For m = 1 To RALDATECGroup.Companys.Count
            Dim C As Company
            C = RALDATECGroup.Companys.Item(m)
            For j = 1 To C.Bus.Count
                Dim V As Bu
                V = C.Bus.Item(j)
                If V.ID = BU_ID Then
                    Return V
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Function GetBu(ByVal BuName As String) As Bu
        For m = 1 To RALDATECGroup.Companys.Count
            Dim C As Company
            C = RALDATECGroup.Companys.Item(m)
            For j = 1 To C.Bus.Count
                Dim V As Bu
                V = C.Bus.Item(j)
                If V.Name = BuName Then
                    Return V
                End If
            Next
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Also searches RALDATECGroup, matching ID_Supplier instead of ID, and returns the first match
    ''' across all companies.
    ''' </summary>
    Public Function GetBu_BySupplier_ID(ByVal Bu_Supplier_ID As Long) As Bu
        For m = 1 To RALDATECGroup.Companys.Count
            Dim C As Company
            C = RALDATECGroup.Companys.Item(m)
            For j = 1 To C.Bus.Count
                Dim V As Bu
                V = C.Bus.Item(j)
                If V.ID_Supplier = Bu_Supplier_ID Then
                    Return V
                End If
            Next
        Next
        Return Nothing
    End Function
#End Region

#Region "获取仓库"
    ''' <summary>
    ''' Searches RALDATECGroup, like GetBu.
    ''' </summary>
    Public Function GetWarehouse(ByVal WID As Integer) As WareHouse
        For m = 1 To RALDATECGroup.Companys.Count
            Dim C As Company
            C = RALDATECGroup.Companys.Item(m)
            For j = 1 To C.WareHouses.Count
                Dim V As WareHouse
                V = C.WareHouses.Item(j)
                If V.ID = WID Then
                    Return V
                End If
            Next
        Next
        Return Nothing
    End Function
#End Region
End Class

''' <summary>
''' Keeps companies in a 1-based VB Collection, where integer indexes are positions and string
''' indexes are the keys given to Add.
''' </summary>
Public Class Companys
    Private mCol As New Collection

    Public ReadOnly Property Count() As Integer
        Get
            Return mCol.Count
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As Company
        Get
            Return mCol(index)
        End Get
    End Property
    Default Public Overloads ReadOnly Property Item(ByVal index As String) As Company
        Get
            Return mCol(index)
        End Get
    End Property
    ''' <summary>
    ''' Before wins when both Before and After are given, and the chosen neighbour is turned into
    ''' its position with GetIndex before the insert.
    ''' </summary>
    Public Sub Add(ByVal Company As Company, Optional ByVal key As String = Nothing, Optional ByVal Before As Company = Nothing, Optional ByVal After As Company = Nothing)
        Dim iBefore, iAfter As Integer
        If Before Is Nothing And After Is Nothing Then
            mCol.Add(Company, key)
        ElseIf Not Before Is Nothing Then
            iBefore = GetIndex(Before)
            mCol.Add(Company, key, iBefore)
        Else
            iAfter = GetIndex(After)
            mCol.Add(Company, key, , iAfter)
        End If
    End Sub
    Public Sub Remove(ByVal index As Integer)
        mCol.Remove(index)
    End Sub
    Public Sub Remove(ByVal index As String)
        mCol.Remove(index)
    End Sub
    ''' <summary>
    ''' Removes only the first item that Object.Equals matches, then stops; nothing changes when no
    ''' item matches.
    ''' </summary>
    Public Sub Remove(ByVal Company As Company)
        For i = 1 To mCol.Count
            If Object.Equals(mCol.Item(i), Company) Then
                mCol.Remove(i)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the 1-based position of the first equal item, or 0 when the company is absent.
    ''' </summary>
    Public Function GetIndex(ByVal O As Company) As Integer
        For i = 1 To mCol.Count
            If Object.Equals(mCol.Item(i), O) Then
                Return i
            End If
        Next
        Return 0
    End Function

End Class
