Imports DataControl

''' <summary>
''' A customer program (a row of Program): the products a Bu makes for one customer project.
''' Phrase is its phase (Program_Phrase); Root is the program it was derived from.
''' </summary>
<Serializable()> Public Class Program
    Private mID As Long
    Private mName As String = ""
    Private mCustomer_ID As Integer
    Private mCustomer As Customer
    Private mManager As Integer
    Private mRemark As String = ""
    Private mPhrase As ProgramPhrase = ProgramPhrase.意向阶段
    Private mStartDate As Date
    Private mRoot As Long

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads the program Program_ID. An unknown ID leaves an empty program with that ID.
    ''' </summary>
    Public Sub New(ByVal Program_ID As Long)
        mID = Program_ID
        Dim dr As DataRow = ERP_Sql.PRow("Select Program_Name,Customer_ID,Manager,Convert(nvarchar(4000),Remark) As Remark,Program_Phrase,Start_Date,Root From Program Where Program_ID=@p0", Program_ID)
        If dr Is Nothing Then Exit Sub
        mName = DC.NotNull(dr.Item("Program_Name"))
        mCustomer_ID = CInt(DC.Isnull(dr.Item("Customer_ID"), 0))
        mManager = CInt(DC.Isnull(dr.Item("Manager"), 0))
        mRemark = DC.NotNull(dr.Item("Remark"))
        mPhrase = CInt(DC.Isnull(dr.Item("Program_Phrase"), ProgramPhrase.意向阶段))
        mStartDate = DC.Isnull(dr.Item("Start_Date"), Date.MinValue)
        mRoot = CLng(DC.Isnull(dr.Item("Root"), 0))
    End Sub

    Property ID As Long
        Get
            Return mID
        End Get
        Set(ByVal value As Long)
            mID = value
        End Set
    End Property
    Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    ''' <summary>
    ''' The program's customer. A loaded program finds it through the company
    ''' (ERP_RALDATEC.RALDATEC.GetCustomer) the first time it is read.
    ''' </summary>
    Property Customer As Customer
        Get
            If mCustomer Is Nothing AndAlso mCustomer_ID > 0 Then
                mCustomer = ERP_RALDATEC.RALDATEC.GetCustomer(mCustomer_ID)
            End If
            Return mCustomer
        End Get
        Set(ByVal value As Customer)
            mCustomer = value
        End Set
    End Property
    ''' <summary>HR_ID of the program manager.</summary>
    Property Manager As Integer
        Get
            Return mManager
        End Get
        Set(ByVal value As Integer)
            mManager = value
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
    Property Phrase As ProgramPhrase
        Get
            Return mPhrase
        End Get
        Set(ByVal value As ProgramPhrase)
            mPhrase = value
        End Set
    End Property
    Property StartDate As Date
        Get
            Return mStartDate
        End Get
        Set(ByVal value As Date)
            mStartDate = value
        End Set
    End Property
    ''' <summary>Program_ID of the program this one was derived from (Company.GetProgram_ByRoot).</summary>
    Property Root As Long
        Get
            Return mRoot
        End Get
        Set(ByVal value As Long)
            mRoot = value
        End Set
    End Property
End Class
