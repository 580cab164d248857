''' <summary>
''' Describes one search condition: the item name, the column searched, a search type, two option
''' values, a visibility flag and up to two search values. The parameterless constructor leaves
''' fields at their initializers, while the eight-argument constructor copies its arguments straight
''' into them. pstrControlID is set only through its property and is left out of XML serialization,
''' so it holds its empty default after XML deserialization. The properties are plain pass-throughs
''' with no validation or cross-checking.
''' </summary>
<Serializable()> Public Class clsAdvFrmMasterSearch
    ''' <summary>
    ''' Has no initializer, so it stays Nothing after the parameterless constructor, whereas every
    ''' other string field here starts as an empty string.
    ''' </summary>
    Private _pstrSearchItemName As String
    Private _penumSearchType As clsAdvFrmMaster.enumMasterSearchType = clsAdvFrmMaster.enumMasterSearchType.CharType
    Private _penumSearchOption As clsAdvFrmMaster.enumMasterSearchOption = clsAdvFrmMaster.enumMasterSearchOption.VagueOption
    ''' <summary>
    ''' The layout option is a separate field of the same enum with the same default, and nothing
    ''' here keeps it in step with the search option.
    ''' </summary>
    Private _penumSearchOptionLayout As clsAdvFrmMaster.enumMasterSearchOption = clsAdvFrmMaster.enumMasterSearchOption.VagueOption
    Private _pblnVisible As Boolean = True
    Private _pstrSearchColumn As String = ""
    ''' <summary>
    ''' Two independent value slots; no relation between them is enforced here, so either or both
    ''' may be left empty.
    ''' </summary>
    Private _pstrSearchValue1 As String = ""
    Private _pstrSearchValue2 As String = ""
    Private _pstrControlID As String = ""
    ''' <summary>
    ''' XmlIgnore keeps the control ID out of XmlSerializer output; it still takes part in binary
    ''' serialization because the class is marked Serializable.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property pstrControlID() As String
        Get
            Return Me._pstrControlID
        End Get
        Set(ByVal value As String)
            Me._pstrControlID = value
        End Set
    End Property
    ''' <summary>
    ''' XmlSerializer requires this constructor; it keeps every initializer, leaving the item name
    ''' as Nothing.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies each argument unchecked into its field; the control ID is not among them and keeps
    ''' its empty default.
    ''' </summary>
    Public Sub New(ByVal vstrSearchItemName As String, ByVal venumSearchType As clsAdvFrmMaster.enumMasterSearchType, _
    ByVal venumSearchOption As clsAdvFrmMaster.enumMasterSearchOption, ByVal venumSearchOptionLayout As clsAdvFrmMaster.enumMasterSearchOption, ByVal vblnVisible As Boolean, ByVal vstrSearchColumn As String, _
    ByVal vstrSearchValue1 As String, ByVal vstrSearchValue2 As String)
        Me._pstrSearchItemName = vstrSearchItemName
        Me._penumSearchType = venumSearchType
        Me._penumSearchOption = venumSearchOption
        Me._penumSearchOptionLayout = venumSearchOptionLayout
        Me._pblnVisible = vblnVisible
        Me._pstrSearchColumn = vstrSearchColumn
        Me._pstrSearchValue1 = vstrSearchValue1
        Me._pstrSearchValue2 = vstrSearchValue2
    End Sub
    Public Property pstrSearchItemName() As String
        Get
            Return Me._pstrSearchItemName
        End Get
        Set(ByVal value As String)
            Me._pstrSearchItemName = value
        End Set
    End Property
    Public Property penumSearchType() As clsAdvFrmMaster.enumMasterSearchType
        Get
            Return Me._penumSearchType
        End Get
        Set(ByVal value As clsAdvFrmMaster.enumMasterSearchType)
            Me._penumSearchType = value
        End Set
    End Property
    Public Property penumSearchOption() As clsAdvFrmMaster.enumMasterSearchOption
        Get
            Return Me._penumSearchOption
        End Get
        Set(ByVal value As clsAdvFrmMaster.enumMasterSearchOption)
            Me._penumSearchOption = value
        End Set
    End Property
    Public Property penumSearchOptionLayout() As clsAdvFrmMaster.enumMasterSearchOption
        Get
            Return Me._penumSearchOptionLayout
        End Get
        Set(ByVal value As clsAdvFrmMaster.enumMasterSearchOption)
            Me._penumSearchOptionLayout = value
        End Set
    End Property
    Public Property pstrSearchColumn() As String
        Get
            Return Me._pstrSearchColumn
        End Get
        Set(ByVal value As String)
            Me._pstrSearchColumn = value
        End Set
    End Property
    Public Property pblnVisible() As Boolean
        Get
            Return Me._pblnVisible
        End Get
        Set(ByVal value As Boolean)
            Me._pblnVisible = value
        End Set
    End Property
    Public Property pstrSearchValue1() As String
        Get
            Return Me._pstrSearchValue1
        End Get
        Set(ByVal strSearchValue1 As String)
            Me._pstrSearchValue1 = strSearchValue1
        End Set
    End Property
    Public Property pstrSearchValue2() As String
        Get
            Return Me._pstrSearchValue2
        End Get
        Set(ByVal strSearchValue2 As String)
            Me._pstrSearchValue2 = strSearchValue2
        End Set
    End Property
End Class
