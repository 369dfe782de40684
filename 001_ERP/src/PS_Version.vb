Imports DataControl

''' <summary>
''' A structure version of a Product (a row of PS_Version). PS_Table is the name of the version's
''' parts-list table, PS_&lt;Product_ID&gt;_&lt;Version&gt;, made by Product.CreatePS_Table.
''' </summary>
<Serializable()> Public Class PS_Version
    Private mID As Long
    Private mVersion As String = ""
    Private mIV_ID As Long
    Private mPS_Table As String = ""
    Private mEffectiveDate As Date = Today
    Private mDescription As String = ""
    Private mProduct As Product

    Public Sub New()
    End Sub

    ''' <summary>
    ''' From a row of PS_Version (Select * From PS_Version ...).
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        mID = dr.Item("PS_ID")
        mVersion = DC.NotNull(dr.Item("PS_Version"))
        mIV_ID = CLng(DC.Isnull(dr.Item("IV_ID"), 0))
        mPS_Table = DC.NotNull(dr.Item("PS_Table"))
        mEffectiveDate = DC.Isnull(dr.Item("PS_EffectiveDate"), Date.MinValue)
        mDescription = DC.NotNull(dr.Item("Version_Description"))
    End Sub

    ''' <summary>PS_ID; 0 until the version is saved.</summary>
    Property ID As Long
        Get
            Return mID
        End Get
        Set(ByVal value As Long)
            mID = value
        End Set
    End Property
    Property Version As String
        Get
            Return mVersion
        End Get
        Set(ByVal value As String)
            mVersion = value
        End Set
    End Property
    ''' <summary>The material version (Item_Version.IV_ID) the product is made as in this version.</summary>
    Property IV_ID As Long
        Get
            Return mIV_ID
        End Get
        Set(ByVal value As Long)
            mIV_ID = value
        End Set
    End Property
    ''' <summary>Name of the parts-list table; "" for a version without a BOM of its own.</summary>
    Property PS_Table As String
        Get
            Return mPS_Table
        End Get
        Set(ByVal value As String)
            mPS_Table = value
        End Set
    End Property
    Property EffectiveDate As Date
        Get
            Return mEffectiveDate
        End Get
        Set(ByVal value As Date)
            mEffectiveDate = value
        End Set
    End Property
    Property Description As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property
    Property Product As Product
        Get
            Return mProduct
        End Get
        Set(ByVal value As Product)
            mProduct = value
        End Set
    End Property
End Class
