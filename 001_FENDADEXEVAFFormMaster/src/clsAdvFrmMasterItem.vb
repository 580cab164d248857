' Holds the settings for one master item: its type, display name, size text, visibility and nowrap
' flags, the columns that supply its data and tooltip, a display type and a number. The properties
' are plain pass-throughs to private fields with no validation. Both constructors leave the two
' data arrays as Nothing, so callers fill them afterwards through pastrData and pastrToolTipData.
' Those arrays are kept out of XML serialization, while the scalar settings round-trip through it.
Imports System.Web
Imports FENDADEX.EV.AF
<Serializable()> Public Class clsAdvFrmMasterItem
    ''' <summary>
    ''' These initial values hold only for the parameterless constructor; the nine-argument
    ''' constructor overwrites every scalar field, including this one.
    ''' </summary>
    Private _penumType As clsAdvFrmMaster.enumMasterItemType = clsAdvFrmMaster.enumMasterItemType.Other
    Private _pstrSize As String = ""
    Private _pblnNowrap As Boolean = False
    Private _pstrItemName As String = ""
    Private _pstrColumnName As String = ""
    Private _pstrToolTipColumnName As String = ""
    ''' <summary>
    ''' Neither array is allocated here or in any constructor, so each stays Nothing until assigned
    ''' and callers must check for Nothing before indexing.
    ''' </summary>
    Private _pastrData() As String
    Private _pastrToolTipData() As String
    Private _pblnVisible As Boolean = True
    Private _pintNumber As Integer = 0
    Private _penumMasterItemDisplayType As clsAdvFrmMaster.enumMasterItemDisplayType = clsAdvFrmMaster.enumMasterItemDisplayType.None
    ''' <summary>
    ''' XmlIgnore keeps the array out of XmlSerializer output, so after an XML round trip it comes
    ''' back as Nothing; the Serializable attribute still includes the field in binary
    ''' serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property pastrData() As String()
        Get
            ' Returns the stored array reference itself, so element changes a caller makes through
            ' it are seen by this item.
            Return Me._pastrData
        End Get
        Set(ByVal value As String())
            Me._pastrData = value
        End Set
    End Property
    ''' <summary>
    ''' Same treatment as pastrData: skipped by XmlSerializer, so it is Nothing after XML
    ''' deserialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property pastrToolTipData() As String()
        Get
            Return Me._pastrToolTipData
        End Get
        Set(ByVal value As String())
            Me._pastrToolTipData = value
        End Set
    End Property
    Public Property penumType() As clsAdvFrmMaster.enumMasterItemType
        Get
            Return Me._penumType
        End Get
        Set(ByVal value As clsAdvFrmMaster.enumMasterItemType)
            Me._penumType = value
        End Set
    End Property
    Public Property pstrSize() As String
        Get
            Return Me._pstrSize
        End Get
        Set(ByVal value As String)
            Me._pstrSize = value
        End Set
    End Property
    Public Property pblnNowrap() As Boolean
        Get
            Return Me._pblnNowrap
        End Get
        Set(ByVal value As Boolean)
            Me._pblnNowrap = value
        End Set
    End Property
    Public Property pstrItemName() As String
        Get
            Return Me._pstrItemName
        End Get
        Set(ByVal value As String)
            Me._pstrItemName = value
        End Set
    End Property
    Public Property pstrColumnName() As String
        Get
            Return Me._pstrColumnName
        End Get
        Set(ByVal value As String)
            Me._pstrColumnName = value
        End Set
    End Property
    Public Property pstrToolTipColumnName() As String
        Get
            Return Me._pstrToolTipColumnName
        End Get
        Set(ByVal value As String)
            Me._pstrToolTipColumnName = value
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
    Public Property penumMasterItemDisplayType() As clsAdvFrmMaster.enumMasterItemDisplayType
        Get
            Return Me._penumMasterItemDisplayType
        End Get
        Set(ByVal value As clsAdvFrmMaster.enumMasterItemDisplayType)
            Me._penumMasterItemDisplayType = value
        End Set
    End Property
    Public Property pintNumber() As Integer
        Get
            Return _pintNumber
        End Get
        Set(ByVal value As Integer)
            _pintNumber = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor; it leaves every field at its initializer
    ''' value before properties are assigned.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies each argument into its field with no checks, so a Nothing string stays Nothing rather
    ''' than taking the empty-string default.
    ''' </summary>
    Public Sub New(ByVal venumType As clsAdvFrmMaster.enumMasterItemType, ByVal vstrItemName As String, ByVal vstrSize As String, ByVal vblnVisible As Boolean, ByVal vblnNowrap As Boolean, ByVal vstrColumnName As String, ByVal vstrToolTipColumnName As String, ByVal venumMasterItemDisplayType As clsAdvFrmMaster.enumMasterItemDisplayType, ByVal vintNumber As Integer)
        Me._penumType = venumType
        Me._pstrItemName = vstrItemName
        Me._pstrSize = vstrSize
        Me._pblnVisible = vblnVisible
        Me._pblnNowrap = vblnNowrap
        Me._pstrColumnName = vstrColumnName
        Me._pstrToolTipColumnName = vstrToolTipColumnName
        Me._penumMasterItemDisplayType = venumMasterItemDisplayType
        Me._pintNumber = vintNumber
    End Sub
End Class
