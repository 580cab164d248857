' Applies a language-specific title to a control through its clsAdvTitleResource.
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.MobileConnector.Workflow


<Serializable()> _
Public Class clsAdvHTMLCustomTitle
    Inherits clsAdvHTMLCustomBase
    Public Property pobjTitleResource As clsAdvTitleResource

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(venumHTMLAttributeAddType As clsDefinition.enumHTMLAttributeAddType, vobjTitleResource As clsAdvTitleResource)
        MyBase.New()
        Me.penumHTMLAttributeAddType = venumHTMLAttributeAddType
        Me.pobjTitleResource = vobjTitleResource
    End Sub

    Public Overrides Sub mHTMLCustomAdd(ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, venumAddType As clsDefinition.enumHTMLAttributeAddType, vstrLanguageCode As String)
        ' Runs only when the stored add type equals venumAddType exactly; pobjTitleResource must
        ' be set.
        If Me.penumHTMLAttributeAddType = venumAddType Then
            Me.pobjTitleResource.mSetTitle(robjControl, vstrLanguageCode)
        End If
    End Sub
End Class
