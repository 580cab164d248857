' Base for serializable customizations (title, visibility, attribute) applied to server-side HTML
' controls. mGetHTMLCustom selects the entries that apply to a given add type. The form overloads
' look up a control by name, or one per detail row, and pass it to the subclass's mHTMLCustomAdd
' for the actual change.
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Data
Imports System.Xml.Serialization
Imports FENDADEX.EV.AF.Form.Master
Imports FENDADEX.MobileConnector.Workflow

<Serializable()> _
<XmlInclude(GetType(clsAdvHTMLCustomAttribute)) _
, XmlInclude(GetType(clsAdvHTMLCustomTitle)) _
, XmlInclude(GetType(clsAdvHTMLCustomVisible)) _
> _
Public MustInherit Class clsAdvHTMLCustomBase
    Public Property penumHTMLAttributeAddType As clsDefinition.enumHTMLAttributeAddType

    Public Sub New()
    End Sub

    Public MustOverride Overloads Sub mHTMLCustomAdd(ByRef robjControl As HtmlControl, venumAddType As clsDefinition.enumHTMLAttributeAddType, vstrLanguageCode As String)

    Public Shared Function mGetHTMLCustom(venumAddType As clsDefinition.enumHTMLAttributeAddType, vaobjHTMLCustom As clsAdvHTMLCustomBase()) As clsAdvHTMLCustomBase()
        ' Keeps entries whose add type equals the requested one or is All; a Nothing array makes
        ' Where throw ArgumentNullException.
        Return vaobjHTMLCustom.Where(Function(p) p.penumHTMLAttributeAddType = venumAddType Or p.penumHTMLAttributeAddType = clsDefinition.enumHTMLAttributeAddType.All).ToArray
    End Function
    Public Overloads Sub mHTMLCustomAdd(ByRef robjForm As HtmlForm, venumAddType As clsDefinition.enumHTMLAttributeAddType, vstrCtrlName As String, vstrLanguageCode As String)
        ' A blank name or a control not found is ignored; a found control that is not an
        ' HtmlControl makes CType throw.
        If String.IsNullOrEmpty(vstrCtrlName) Then
            Exit Sub
        End If

        Dim objWork As HtmlControl = CType(robjForm.FindControl(vstrCtrlName), HtmlControl)
        If objWork Is Nothing Then
            Exit Sub
        End If

        Me.mHTMLCustomAdd(objWork, venumAddType, vstrLanguageCode)

    End Sub

    Public Overloads Sub mHTMLCustomAdd(ByRef robjForm As HtmlForm, venumAddType As clsDefinition.enumHTMLAttributeAddType, vstrCtrlName As String, vstrLanguageCode As String, vstrDetailCountFormat As String, vintLoopMax As Integer)
        Dim objCtrl As HtmlControl

        ' Detail controls are named base_ plus the formatted row number, e.g. format "{0:00}" and
        ' row 3 give txtQty_03. The walk stops at the first missing row or at vintLoopMax.
        For intDetailCount As Integer = 1 To vintLoopMax
            objCtrl = CType(robjForm.FindControl(vstrCtrlName & "_" & String.Format(vstrDetailCountFormat, intDetailCount)), HtmlControl)
            If objCtrl Is Nothing Then
                Exit For
            Else
                Me.mHTMLCustomAdd(objCtrl, venumAddType, vstrLanguageCode)
            End If

            objCtrl = Nothing
        Next

    End Sub
End Class
