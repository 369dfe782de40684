''' <summary>
''' A customer group (a row of Customer) with its programs, as a company holds it (Company.Customers).
''' Show_Name is the Chinese name, or the English name when that is empty.
''' </summary>
<Serializable()> Public Class Customer
    Private mID As Integer
    Private mChineseName As String = ""
    Private mEnglishName As String = ""
    Private mWebSite As String = ""
    Private mRemark As String = ""
    Private mLogo As Image
    Private mCompany As Company
    Private mPrograms As New ProgramSet

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the customer Cus_ID with its programs. An unknown ID leaves an empty customer with that ID.
    ''' </summary>
    Public Sub New(ByVal Cus_ID As Integer)
        mID = Cus_ID
        Dim dr As DataRow = ERP_Sql.PRow("Select * From Customer Where Customer_ID=@p0", Cus_ID)
        If dr IsNot Nothing Then Fill(dr)
        Dim dtProg As DataTable = ERP_Sql.PTable("Select * From Program Where Customer_ID=@p0 Order By Program_ID", Cus_ID)
        Fill_Programs(dtProg.Select())
    End Sub

    ''' <summary>
    ''' The customer of a Customer row, belonging to Com (its programs are not loaded).
    ''' </summary>
    Public Sub New(ByVal dr As DataRow, ByVal Com As Company)
        Fill(dr)
        mCompany = Com
    End Sub

    ''' <summary>
    ''' The customer whose Customer_ID the row carries, read from the Customer table, with its programs
    ''' taken from dtProg (the company's Program rows). The product, item, version and parts-list tables
    ''' are the company's loaded tables; a program keeps none of them.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow, ByVal dtProg As DataTable, ByVal dtProduct As DataTable, ByVal dtItem As DataTable,
                   ByVal dtPS As DataTable, ByVal dtIV As DataTable, ByVal Com As Company)
        Me.New(CInt(dr("Customer_ID")), Nothing, dtProg, dtProduct, dtItem, dtPS, dtIV, Com)
    End Sub

    ''' <summary>
    ''' The customer Cus_ID, its row taken from dtCus when that holds it (else read from the database),
    ''' with its programs taken from dtProg.
    ''' </summary>
    Public Sub New(ByVal Cus_ID As Integer, ByVal dtCus As DataTable, ByVal dtProg As DataTable, ByVal dtProd As DataTable,
                   ByVal dtItem As DataTable, ByVal dtPS As DataTable, ByVal dtIV As DataTable, ByVal Com As Company)
        mID = Cus_ID
        mCompany = Com
        Dim dr As DataRow = Nothing
        If dtCus IsNot Nothing AndAlso dtCus.Columns.Contains("Customer_Chinese_Name") Then
            Dim rs() As DataRow = dtCus.Select("Customer_ID=" & Cus_ID)
            If rs.Length > 0 Then dr = rs(0)
        End If
        If dr Is Nothing Then dr = ERP_Sql.PRow("Select * From Customer Where Customer_ID=@p0", Cus_ID)
        If dr IsNot Nothing Then Fill(dr)
        If dtProg IsNot Nothing Then
            Fill_Programs(dtProg.Select("Customer_ID=" & Cus_ID, "Program_ID"))
        End If
    End Sub

    Private Sub Fill(ByVal dr As DataRow)
        Dim T As DataTable = dr.Table
        mID = CInt(dr("Customer_ID"))
        If T.Columns.Contains("Customer_Chinese_Name") Then mChineseName = DC.NotNull(dr("Customer_Chinese_Name"))
        If T.Columns.Contains("Customer_English_Name") Then mEnglishName = DC.NotNull(dr("Customer_English_Name"))
        If T.Columns.Contains("Customer_WebSite") Then mWebSite = DC.NotNull(dr("Customer_WebSite"))
        If T.Columns.Contains("Customer_Remark") Then mRemark = DC.NotNull(dr("Customer_Remark"))
        If T.Columns.Contains("Customer_Logo") AndAlso TypeOf dr("Customer_Logo") Is Byte() Then
            Try
                mLogo = AA.ImageFromBytes(dr("Customer_Logo"))
            Catch ex As ArgumentException
                mLogo = Nothing
            End Try
        End If
    End Sub

    Private Sub Fill_Programs(ByVal Rows() As DataRow)
        mPrograms = New ProgramSet
        For Each r As DataRow In Rows
            Dim dt As DataTable = r.Table
            Dim P As New Program
            P.ID = CLng(r("Program_ID"))
            P.Name = DC.NotNull(r("Program_Name"))
            If dt.Columns.Contains("Manager") Then P.Manager = CInt(DC.Isnull(r("Manager"), 0))
            If dt.Columns.Contains("Remark") Then P.Remark = DC.NotNull(r("Remark"))
            If dt.Columns.Contains("Program_Phrase") Then P.Phrase = CInt(DC.Isnull(r("Program_Phrase"), ProgramPhrase.意向阶段))
            If dt.Columns.Contains("Start_Date") Then P.StartDate = DC.Isnull(r("Start_Date"), Date.MinValue)
            If dt.Columns.Contains("Root") Then P.Root = CLng(DC.Isnull(r("Root"), 0))
            P.Customer = Me
            mPrograms.Add(P)
        Next
    End Sub

    Property ID As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property
    Property ChineseName As String
        Get
            Return mChineseName
        End Get
        Set(ByVal value As String)
            mChineseName = value
        End Set
    End Property
    Property EnglishName As String
        Get
            Return mEnglishName
        End Get
        Set(ByVal value As String)
            mEnglishName = value
        End Set
    End Property
    Property WebSite As String
        Get
            Return mWebSite
        End Get
        Set(ByVal value As String)
            mWebSite = value
        End Set
    End Property
    Property Remark As String
        Get
            Return mRemark
        End Get
        Set(ByVal value As String)
            mRemark = value
        End Set
    End Property
    Property Logo As Image
        Get
            Return mLogo
        End Get
        Set(ByVal value As Image)
            mLogo = value
        End Set
    End Property
    Property Company As Company
        Get
            Return mCompany
        End Get
        Set(ByVal value As Company)
            mCompany = value
        End Set
    End Property
    ''' <summary>
    ''' The customer's programs (a ProgramSet, indexes from 1).
    ''' </summary>
    Property Programs As ProgramSet
        Get
            Return mPrograms
        End Get
        Set(ByVal value As ProgramSet)
            mPrograms = value
        End Set
    End Property

    ''' <summary>
    ''' The name shown for the customer: the Chinese name, or the English name when that is empty.
    ''' </summary>
    ReadOnly Property Show_Name As String
        Get
            If mChineseName.Trim <> "" Then Return mChineseName
            Return mEnglishName
        End Get
    End Property
End Class
