' Shows or hides a control according to a stored flag.
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.MobileConnector.Workflow


<Serializable> _
Public Class clsAdvHTMLCustomVisible
    Inherits clsAdvHTMLCustomBase

    Public Property pblnVisible As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(venumHTMLAttributeAddType As clsDefinition.enumHTMLAttributeAddType, vblnVisible As Boolean)
        MyBase.New()
        Me.penumHTMLAttributeAddType = venumHTMLAttributeAddType
        Me.pblnVisible = vblnVisible
    End Sub

    Public Overrides Sub mHTMLCustomAdd(ByRef robjControl As System.Web.UI.HtmlControls.HtmlControl, venumAddType As clsDefinition.enumHTMLAttributeAddType, vstrLanguageCode As String)
        ' Runs only on an exact add-type match; in ASP.NET a control with Visible set to False is
        ' not rendered at all.
        If Me.penumHTMLAttributeAddType = venumAddType Then
            robjControl.Visible = Me.pblnVisible
        End If
    End Sub
End Class
