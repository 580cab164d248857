' Builds a client-side required check for a group of linked checkboxes. The check fails only when
' every linked box is unchecked, and it reports against the first one. It also emits a per-row
' test that decides whether a detail row counts as filled in. Scripts are produced only when the
' control's type name is HtmlInputCheckBox; any other control gets an empty string.
Option Strict On


Imports System.Web.UI.HtmlControls
Imports FENDADEX.EV.AF.Mobile.Form.Constant.clsConstValue


Public Class clsAdvFormatCheck
    Inherits clsAdvFormatBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the linked checkbox names and the default value object.
    ''' </summary>
    Public Sub New(ByVal vastrLinkControl() As String, ByVal vobjDefaultValue As clsAdvDefaultBase)

        pastrLinkControl = vastrLinkControl

        pobjDefaultValue = vobjDefaultValue

    End Sub

    ''' <summary>
    ''' Names of the checkboxes that together satisfy the required rule. Nothing turns the checks
    ''' off. When set, the array must hold at least one name, because index 0 is read for ctlError.
    ''' </summary>
    Public Property pastrLinkControl() As String()
        Get
            Return _pastrLinkControl
        End Get
        Set(ByVal value As String())
            _pastrLinkControl = value
        End Set
    End Property
    Private _pastrLinkControl As String()

    ''' <summary>
    ''' Returns an empty string when the control is read-only, when there are no linked boxes, or
    ''' when the field is not required.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then

            '読取専用なら、終わり
            Return ""

        End If

        If pastrLinkControl Is Nothing Then

            '対象が設定されていないならば、終わり
            Return ""

        End If

        ' Parsed as (venumInputType = MustType) = False, so the method exits whenever the input
        ' type is anything other than MustType.
        If venumInputType = clsDefinition.enumInputType.MustType = False Then

            '必須でないなら、終わり
            Return ""

        End If

        Dim sb As New System.Text.StringBuilder

        '必須チェック

        Select Case robjControl.GetType.Name
            Case GetType(HtmlInputCheckBox).Name

                Dim objCheck As HtmlInputCheckBox = CType(robjControl, HtmlInputCheckBox)
                Dim strTarget As String

                sb.Append(vstrTab & "if (vintMode == 0 ")

                ' Appends one unchecked test per linked name, all joined with &&. Links
                ' {"chkA","chkB"} give "if (vintMode == 0 && frmFormData.chkA.checked == false &&
                ' frmFormData.chkB.checked == false )". The condition uses pastrLinkControl, not
                ' vastrCtrlName.
                For Each strTarget In Me.pastrLinkControl

                    sb.Append(String.Format("&& frmFormData.{0}.checked == false ", strTarget))

                Next strTarget
                sb.AppendLine(")")

                sb.AppendLine(vstrTab & "{")
                sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.{0};", pastrLinkControl(0)))
                sb.AppendLine(vstrTab & vbTab & "return false;")
                sb.AppendLine(vstrTab & "}")

        End Select

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Detail-row version of the same group check. Each linked name is resolved at run time as
    ''' "&lt;name&gt;_" + intIndex.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then

            '読取専用なら、終わり
            Return ""

        End If

        If pastrLinkControl Is Nothing Then

            '対象が設定されていないならば、終わり
            Return ""

        End If

        If venumInputType = clsDefinition.enumInputType.MustType = False Then

            '必須でないなら、終わり
            Return ""

        End If

        Dim sb As New System.Text.StringBuilder

        '必須チェック

        Select Case robjControl.GetType.Name
            Case GetType(HtmlInputCheckBox).Name

                Dim objCheck As HtmlInputCheckBox = CType(robjControl, HtmlInputCheckBox)
                Dim strTarget As String

                sb.Append(vstrTab & "if (vintMode == 0 ")

                For Each strTarget In Me.pastrLinkControl

                    sb.Append(String.Format("&& frmFormData.elements(""{0}_"" + intIndex).checked == false ", strTarget))

                Next strTarget
                sb.AppendLine(")")

                sb.AppendLine(vstrTab & "{")
                sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
                sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = frmFormData.elements(""{0}_"" + intIndex);", pastrLinkControl(0)))
                sb.AppendLine(vstrTab & vbTab & "return false;")
                sb.AppendLine(vstrTab & "}")

        End Select

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Emits a test that returns true for row vintIndex. When vblnNullInsert is False, it returns
    ''' true if the box's AdvIsReadOnly attribute is "False", its AdvDefaultValue equals its value
    ''' and it is unchecked, or if AdvDefaultValue differs from the value and it is checked. When
    ''' vblnNullInsert is True, it returns true only when the box is checked. Only vastrCtrlName(0)
    ''' is examined, and non-checkbox controls yield an empty string.
    ''' </summary>
    Public Overrides Function mCreateDetailmBlankCheckFunctionName(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType, ByVal vblnNullInsert As Boolean) As String

        Dim sb As New System.Text.StringBuilder

        If vblnNullInsert = False Then

            Select Case robjControl.GetType.Name
                Case GetType(HtmlInputCheckBox).Name

                    Dim objCheck As HtmlInputCheckBox = CType(robjControl, HtmlInputCheckBox)

                    sb.AppendLine(vstrTab & String.Format("if ((frmFormData.elements(""{0}_"" + vintIndex).{1} == ""False""  && (frmFormData.elements(""{0}_"" + vintIndex).{2} == frmFormData.elements(""{0}_"" + vintIndex).value && frmFormData.elements(""{0}_"" + vintIndex).checked == false)) || (frmFormData.elements(""{0}_"" + vintIndex).{2} != frmFormData.elements(""{0}_"" + vintIndex).value && frmFormData.elements(""{0}_"" + vintIndex).checked == true) ) ", vastrCtrlName(0), "AdvIsReadOnly", "AdvDefaultValue"))
                    sb.AppendLine(vstrTab & "{")
                    sb.AppendLine(vstrTab & vbTab & "return true;")
                    sb.AppendLine(vstrTab & "}")

            End Select

        Else

            Select Case robjControl.GetType.Name
                Case GetType(HtmlInputCheckBox).Name

                    Dim objCheck As HtmlInputCheckBox = CType(robjControl, HtmlInputCheckBox)

                    sb.AppendLine(vstrTab & String.Format("if (frmFormData.elements(""{0}_"" + vintIndex).checked == true  ) ", vastrCtrlName(0), "AdvIsReadOnly"))
                    sb.AppendLine(vstrTab & "{")
                    sb.AppendLine(vstrTab & vbTab & "return true;")
                    sb.AppendLine(vstrTab & "}")

            End Select

        End If

        Return sb.ToString

    End Function

End Class
