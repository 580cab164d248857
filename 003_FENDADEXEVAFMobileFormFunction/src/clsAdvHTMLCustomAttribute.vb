' Holds one HTML attribute key and value that are appended to a control. The pair is applied only
' when the add type requested by the caller equals the type stored on the base class.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports FENDADEX.MobileConnector.Workflow

''' <summary>
''' カスタムプロパティ属性情報
''' </summary>
<Serializable()> _
Public Class clsAdvHTMLCustomAttribute
    Inherits clsAdvHTMLCustomBase


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Stores the add type on the base class, and stores the key and value that mHTMLCustomAdd
    ''' appends.
    ''' </summary>
    Public Sub New(ByVal venumHTMLAttributeAddType As clsDefinition.enumHTMLAttributeAddType, ByVal vstrKey As String, ByVal vstrItem As String)
        MyBase.penumHTMLAttributeAddType = venumHTMLAttributeAddType
        Me._pstrKey = vstrKey
        Me._pstrItem = vstrItem
    End Sub
    ''' <summary>
    ''' キー情報(HTML)
    ''' </summary>
    Private _pstrKey As String
    ''' <summary>
    ''' キー情報(HTML)
    ''' </summary>
    Public Property pstrKey() As String
        Get
            Return _pstrKey
        End Get
        Set(ByVal value As String)
            _pstrKey = value
        End Set
    End Property
    ''' <summary>
    ''' 属性情報
    ''' </summary>
    Private _pstrItem As String
    ''' <summary>
    ''' 属性情報
    ''' </summary>
    Public Property pstrItem() As String
        Get
            Return _pstrItem
        End Get
        Set(ByVal value As String)
            _pstrItem = value
        End Set
    End Property
    ''' <summary>
    ''' カスタム属性を追加します
    ''' </summary>
    ''' <param name="robjControl">対象コントロール</param>
    ''' <param name="venumAddType">属性タイプを追加します</param>
    ''' <param name="vstrLanguageCode">言語コード</param>
    Public Overrides Sub mHTMLCustomAdd(ByRef robjControl As HtmlControls.HtmlControl, ByVal venumAddType As clsDefinition.enumHTMLAttributeAddType, ByVal vstrLanguageCode As String)
        ' The comparison is plain equality, so an entry typed All is applied only when the caller
        ' also passes All. The value is appended to any existing value of the key rather than
        ' replacing it.
        If MyBase.penumHTMLAttributeAddType = venumAddType Then
            clsMethod.mHTMLAttributeAdd(robjControl, Me.pstrKey, Me.pstrItem)
        End If
    End Sub
End Class
