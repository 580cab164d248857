' Holds editor-wide settings as a serializable object: a PDF output flag and size, a NULL-save
' flag for form items, four DM strings, and two registration-info font settings. Each value sits
' in a private field behind a property. The two font properties map between the
' ADV_STR_REGIST_NONE text shown to callers and an empty stored value. New and SetDeault both put
' the PDF pair at False and -1.
Namespace Logic.Common
''' <summary>
''' Serializable marks the private fields as the saved state, so any field added here is saved and
''' restored along with the others.
''' </summary>
<Serializable()> _
Public Class clsCommonSetting
    Private _pblnPDFOutputCheck As Boolean
    Private _pintPDFSize As Integer
    Public Property PDFOutputCheck() As Boolean
        Get
            Return _pblnPDFOutputCheck
        End Get
        Set(ByVal value As Boolean)
            _pblnPDFOutputCheck = value
        End Set
    End Property
    Public Property PDFSize() As Integer
        Get
            Return _pintPDFSize
        End Get
        Set(ByVal value As Integer)
            _pintPDFSize = value
        End Set
    End Property
    ''' <summary>
    ''' Resets only the PDF pair to the same values New sets. FormNullInsert, the DM strings and the
    ''' font settings keep their current values.
    ''' </summary>
    Public Sub SetDeault()
        _pblnPDFOutputCheck = False
        _pintPDFSize = -1
    End Sub

#Region "列項目"
    'ADD 2013/12/17 全項目NULL保存 START ---------------------------------------------------------------------------
    Private _pblnFormNullInsert As Boolean = False
    Public Property FormNullInsert() As Boolean
        Get
            Return _pblnFormNullInsert
        End Get
        Set(ByVal value As Boolean)
            _pblnFormNullInsert = value
        End Set
    End Property
    'ADD 2013/12/17 全項目NULL保存 E N D ---------------------------------------------------------------------------
#End Region

#Region "DM設定(PG用一時的なもの)"
    ''' <summary>
    ''' The four DM strings have no initializer, so each is Nothing until it is set.
    ''' </summary>
    Private _pstrDMURL As String
    Public Property DMURL() As String
        Get
            Return _pstrDMURL
        End Get
        Set(ByVal value As String)
            _pstrDMURL = value
        End Set
    End Property

    Private _pstrDMUser As String
    Public Property DMUser() As String
        Get
            Return _pstrDMUser
        End Get
        Set(ByVal value As String)
            _pstrDMUser = value
        End Set
    End Property

    Private _pstrDMPassword As String
    Public Property DMPassword() As String
        Get
            Return _pstrDMPassword
        End Get
        Set(ByVal value As String)
            _pstrDMPassword = value
        End Set
    End Property

    Private _pstrDMSalt As String
    Public Property DMSalt() As String
        Get
            Return _pstrDMSalt
        End Get
        Set(ByVal value As String)
            _pstrDMSalt = value
        End Set
    End Property
#End Region

#Region "システムコントロール設定"
    Public Const ADV_STR_REGIST_NONE As String = "指定なし"
    Private _pstrRegistInfoFontSize As String = ""
    ''' <summary>
    ''' An empty or Nothing field reads back as ADV_STR_REGIST_NONE, and writing that text stores
    ''' "". For example, setting "指定なし" stores "" and reading returns "指定なし", so "", Nothing and the
    ''' sentinel all read the same.
    ''' </summary>
    Public Property RegistInfoFontSize() As String
        Get
            If String.IsNullOrEmpty(_pstrRegistInfoFontSize) Then
                Return ADV_STR_REGIST_NONE
            End If
            Return _pstrRegistInfoFontSize
        End Get
        Set(ByVal value As String)
            If value = ADV_STR_REGIST_NONE Then
                _pstrRegistInfoFontSize = ""
            Else
                _pstrRegistInfoFontSize = value
            End If
        End Set
    End Property

    Private _pstrRegistInfoFont As String = ""
    ''' <summary>
    ''' Same mapping as RegistInfoFontSize, applied to the font name.
    ''' </summary>
    Public Property RegistInfoFont() As String
        Get
            If String.IsNullOrEmpty(_pstrRegistInfoFont) Then
                Return ADV_STR_REGIST_NONE
            End If
            Return _pstrRegistInfoFont
        End Get
        Set(ByVal value As String)
            If value = ADV_STR_REGIST_NONE Then
                _pstrRegistInfoFont = ""
            Else
                _pstrRegistInfoFont = value
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Repeats the PDF defaults of SetDeault. The font fields start as "" through their
    ''' initializers.
    ''' </summary>
    Public Sub New()
        '' デフォルトコンストラクタ
        _pblnPDFOutputCheck = False
        _pintPDFSize = -1

    End Sub
End Class
End Namespace
