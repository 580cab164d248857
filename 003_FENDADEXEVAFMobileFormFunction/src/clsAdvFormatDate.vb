' Formats date fields that are shown in an element rather than a text box. Clicking the element
' opens a calendar. In read-only state, a companion button named "cmd" plus the control name is
' hidden and the base read-only handling runs. The required check and the per-row filled test read
' the element's innerText, not a value property. The maximum length is fixed at 10, and optional
' From/To bounds start with no value.
Option Strict On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports FENDADEX.EV.AF.Mobile.Form.Constant.clsConstValue
Imports FENDADEX.EV.AF.Mobile.Form.Constant


<Serializable()> _
Public Class clsAdvFormatDate
    Inherits clsAdvFormatBase

    Public Sub New()


    End Sub

    ''' <summary>
    ''' XmlIgnore keeps this fixed value out of XML serialization; it always returns 10.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property pintMaxLength() As Integer
        Get
            Return 10
        End Get
    End Property

    Public Property pdateFrom() As Nullable(Of DateTime)
        Get
            Return _pdateFrom
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _pdateFrom = value
        End Set
    End Property
    ''' <summary>
    ''' A new Nullable(Of DateTime) has HasValue False, so no lower bound is set until one is
    ''' assigned.
    ''' </summary>
    Private _pdateFrom As New Nullable(Of DateTime)()

    Public Property pdateTo() As Nullable(Of DateTime)
        Get
            Return _pdateTo
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            _pdateTo = value
        End Set
    End Property
    Private _pdateTo As New Nullable(Of DateTime)()

    ''' <summary>
    ''' Only a control whose type name is HtmlGenericControl gets the calendar click handler. Every
    ''' other type goes to the base class.
    ''' </summary>
    Public Overrides Sub mSetReadWriteState(ByRef robjControl As Web.UI.Control, _
                    ByVal vblnIsReadOnly As Boolean, ByVal venumInputType As clsDefinition.enumInputType, ByVal vstrDetailCountFormat As String, ByVal vintIndex As Nullable(Of Integer))

        If vblnIsReadOnly = True Then

            Exit Sub

        End If

        Dim objList As HtmlGenericControl

        'HTML生成文字入力フォーマット（入力チェック）
        Select Case robjControl.GetType.Name
            Case GetType(HtmlGenericControl).Name

                If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
                    Exit Sub
                End If

                'キャストして設定し直す
                objList = CType(robjControl, HtmlGenericControl)

                If objList IsNot Nothing Then

                    ' The handler passes the clicked element and the string "divFormData" to
                    ' mOpenCalendar.
                    objList.Attributes.Add("onclick", "mOpenCalendar(this,'divFormData');")

                End If

            Case Else

                MyBase.mSetReadWriteState(robjControl, vblnIsReadOnly, venumInputType, vstrDetailCountFormat, vintIndex)

        End Select

    End Sub

    ''' <summary>
    '''     読取専用の時に必要な操作
    ''' </summary>
    ''' <param name="robjPage"></param>
    ''' <param name="vblnIsReadOnly"></param>
    ''' <param name="venumInputType"></param>
    ''' <param name="vstrCtrlName"></param>
    ''' <remarks></remarks>
    Public Overrides Sub mSetReadOnlyState(ByRef robjPage As Web.UI.Page, _
                    ByVal vblnIsReadOnly As Boolean, _
                    ByVal venumInputType As clsDefinition.enumInputType, _
                    ByVal vstrCtrlName As String)

        ' An empty or Nothing control name, or Manual attribute mode, leaves the page unchanged.
        If String.IsNullOrEmpty(vstrCtrlName) = True Then

            Exit Sub

        End If

        If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
            Exit Sub
        End If


        'カレンダーを表示しているときと読取専用のときはボタンを非表示
        Dim objForm As HtmlForm = robjPage.Form
        ' CType of Nothing gives Nothing, so a missing button is passed on and skipped by the
        ' shared overload. A control with that ID but a different type would raise
        ' InvalidCastException.
        Dim objButton As HtmlInputButton = CType(objForm.FindControl("cmd" & vstrCtrlName), HtmlInputButton)

        mSetReadOnlyState(objForm.FindControl(vstrCtrlName), objButton, vblnIsReadOnly, venumInputType)


    End Sub

    ''' <summary>
    '''     読取専用の時に必要な操作
    ''' </summary>
    ''' <param name="robjPage"></param>
    ''' <param name="vblnIsReadOnly"></param>
    ''' <param name="venumInputType"></param>
    ''' <param name="vstrCtrlName"></param>
    ''' <remarks></remarks>
    Public Overrides Sub mSetReadOnlyState(ByRef robjPage As Web.UI.Page, _
                    ByVal vblnIsReadOnly As Boolean, _
                    ByVal venumInputType As clsDefinition.enumInputType, _
                    ByVal vstrCtrlName As String, ByVal vstrDetailCountFormat As String, ByVal vintLoopMax As Integer)

        ' Walks detail rows from 1 to vintLoopMax. Each ID is the name, "_" and the counter
        ' formatted with vstrDetailCountFormat. For example, "dtBirth" with "{0:00}" and counter 3
        ' gives "dtBirth_03", and the button is "cmddtBirth_03". The loop stops at the first row
        ' whose control is absent.
        If String.IsNullOrEmpty(vstrCtrlName) = True Then

            Exit Sub

        End If

        If Me.penumAttributeAdd = clsDefinition.enumAttributeAdd.Manual Then
            Exit Sub
        End If

        Dim objForm As HtmlForm = robjPage.Form
        Dim objButton As HtmlInputButton
        Dim objControl As Control

        For intCount As Integer = 1 To vintLoopMax
            objControl = objForm.FindControl(String.Format("{0}_{1}", vstrCtrlName, String.Format(vstrDetailCountFormat, intCount)))

            If objControl Is Nothing Then
                Exit For
            End If

            objButton = CType(objForm.FindControl(String.Format("{0}_{1}", "cmd" & vstrCtrlName, String.Format(vstrDetailCountFormat, intCount))), HtmlInputButton)

            mSetReadOnlyState(objControl, objButton, vblnIsReadOnly, venumInputType)

        Next intCount


    End Sub


    ''' <summary>
    ''' Shared by both page-level overloads. When the field is not read-only it does nothing. When
    ''' read-only, it hides the button if present and then applies the base read-only handling to
    ''' the control.
    ''' </summary>
    Public Overloads Sub mSetReadOnlyState(ByRef robjControl As Control, ByRef robjButtonControl As HtmlInputButton, _
                        ByVal vblnIsReadOnly As Boolean, _
                        ByVal venumInputType As clsDefinition.enumInputType)

        'カレンダーを表示しているときと読取専用のときはボタンを非表示

        If vblnIsReadOnly = True Then

            If CType(robjButtonControl, HtmlInputButton) IsNot Nothing Then

                CType(robjButtonControl, HtmlInputButton).Visible = False

            End If

            MyBase.mSetReadOnlyState(robjControl, vblnIsReadOnly, venumInputType)

        End If

    End Sub

    ''' <summary>
    ''' Emits only a required check, and only for MustType. The element's innerText is tested
    ''' through its name used as a bare script identifier, for example dtBirth.innerText.
    ''' </summary>
    Public Overrides Function mCreateClientCheckScriptMain(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then

            '読取専用なら、終わり
            Return ""

        End If

        '基本の入力チェックがあった場合、作成後に追加、削除する
        Dim sb As New System.Text.StringBuilder

        '必須チェック

        If venumInputType = clsDefinition.enumInputType.MustType Then

            sb.AppendLine(vstrTab & String.Format("if (vintMode == 0 && {0}.innerText == """" )", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & "{")
            sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = {0};", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & vbTab & "return false;")
            sb.AppendLine(vstrTab & "}")

        End If


        Return sb.ToString

    End Function

    Public Overrides Function mCreateClientCheckScriptDetail(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vstrTitle As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType) As String

        If vblnIsReadOnly = True Then

            '読取専用なら、終わり
            Return ""

        End If

        '基本の入力チェックがあった場合、作成後に追加、削除する
        Dim sb As New System.Text.StringBuilder

        '必須チェック

        If venumInputType = clsDefinition.enumInputType.MustType Then

            ' Detail rows are found with document.getElementById on "<name>_" + intIndex.
            sb.AppendLine(vstrTab & String.Format("if (vintMode == 0 && document.getElementById(""{0}_"" + intIndex).innerText == """" )", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & "{")
            sb.AppendLine(vstrTab & vbTab & String.Format("strMeg = ""{0}は省略できません"";", vstrTitle.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")))
            sb.AppendLine(vstrTab & vbTab & String.Format("ctlError = document.getElementById(""{0}_"" + intIndex);", vastrCtrlName(0)))
            sb.AppendLine(vstrTab & vbTab & "return false;")
            sb.AppendLine(vstrTab & "}")

        End If


        Return sb.ToString

    End Function

    ''' <summary>
    ''' The emitted test reads vintIndex, not intIndex. It returns true when the row's element shows
    ''' any text.
    ''' </summary>
    Public Overrides Function mCreateDetailmBlankCheckFunctionName(ByVal vstrTab As String, ByVal vastrCtrlName() As String, ByVal vblnIsReadOnly As Boolean, ByRef robjControl As HtmlControl, ByVal venumInputType As clsDefinition.enumInputType, ByVal vblnNullInsert As Boolean) As String

        Dim sb As New System.Text.StringBuilder

        If vblnNullInsert = False Then

            Select Case robjControl.GetType.Name
                ' Both branches emit the same non-empty test. Nothing is emitted unless the
                ' control's type name is HtmlInputText or HtmlGenericControl.
                Case GetType(HtmlInputText).Name, GetType(HtmlGenericControl).Name

                    sb.AppendLine(vstrTab & String.Format("if (document.getElementById(""{0}_"" + vintIndex).innerText != """" )", vastrCtrlName(0)))
                    sb.AppendLine(vstrTab & "{")
                    sb.AppendLine(vstrTab & vbTab & "return true;")
                    sb.AppendLine(vstrTab & "}")

            End Select

        Else

            Select Case robjControl.GetType.Name
                Case GetType(HtmlInputText).Name, GetType(HtmlGenericControl).Name

                    sb.AppendLine(vstrTab & String.Format("if (document.getElementById(""{0}_"" + vintIndex).innerText != """" )", vastrCtrlName(0)))
                    sb.AppendLine(vstrTab & "{")
                    sb.AppendLine(vstrTab & vbTab & "return true;")
                    sb.AppendLine(vstrTab & "}")

            End Select

        End If

        Return sb.ToString

    End Function

End Class
